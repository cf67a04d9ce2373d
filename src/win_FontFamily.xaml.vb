' Dialog that lists the installed system font families for the user to choose from. Loaded fills
' the list with FontName wrappers. The confirm button, or a double-click on a selected entry, sets
' isApply and closes; the other button only closes. After closing, the caller reads isApply and
' getFont.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class win_FontFamily
  Inherits Window
  Public isApply As Boolean = False
  ''' <summary>
  ''' Holds one family name behind a Name property so each list item is an object rather than a bare
  ''' string.
  ''' </summary>
  Public Class FontName
    Private m_FontName As String
    Public Property Name() As String
      Get
        Return m_FontName
      End Get
      Set(value As String)
        m_FontName = value
      End Set
    End Property

    Public Sub New(Name As String)
      m_FontName = Name
    End Sub
  End Class

  Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
    Me.Close()
  End Sub

  Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
    isApply = True
    Me.Close()
  End Sub

  ''' <summary>
  ''' Returns the selected family name, or "" (no family argument) when nothing is selected; check
  ''' isApply for whether the user confirmed.
  ''' </summary>
  Public Function getFont() As String

    ' If anything here throws, the function leaves the Try without a Return and yields Nothing
    ' rather than "".
    Try


      Dim tempBack As String = ""
      If lst_Fonts.SelectedIndex > -1 Then
        ' The cast holds because Loaded fills ItemsSource with FontName objects.
        tempBack = CType(lst_Fonts.SelectedItem, FontName).Name
      End If
      Return tempBack

    Catch ex As Exception
    End Try
  End Function

  Private Sub win_FontFamily_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    Try
      Dim ObjList As New List(Of FontName)
      Dim sysFnt As List(Of System.Windows.Media.FontFamily) = System.Windows.Media.Fonts.SystemFontFamilies.ToList
      If sysFnt.Count > 0 Then
        For i As Integer = 0 To sysFnt.Count - 1
          ' FontFamily.Source is the family name string stored for each entry.
          ObjList.Add(New FontName(sysFnt(i).Source.ToString))
        Next
        lst_Fonts.ItemsSource = Nothing
        lst_Fonts.ItemsSource = ObjList
      End If

    Catch ex As Exception

    End Try
  End Sub

  Private Sub lst_Fonts_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
    Try
      ' A double-click that lands on no item leaves the dialog open.
      If lst_Fonts.SelectedIndex > -1 Then
        isApply = True
        Me.Close()
      End If

    Catch ex As Exception

    End Try
  End Sub
End Class
