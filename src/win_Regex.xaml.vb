Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Editor for a regular expression. The caller fills myEditor.Text without quotes, opens the
''' window with ShowDialog and, when isApply is True, reads myEditor.Text back.
''' </summary>
Public Class win_Regex
    ''' <summary>
    ''' Stays False when the window is closed with Cancel or the title bar.
    ''' </summary>
    Public isApply As Boolean = False

    Private Sub win_Regex_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The callers pass the pattern as stored, with R's doubled backslashes, and double them
        ' again with RecodeRegEx on apply; the editor shows them single.
        myEditor.Text = myEditor.Text.Replace("\\", "\")
        Dim Items As New List(Of RegexItem)
        Items.Add(New RegexItem(".", "Any character"))
        Items.Add(New RegexItem("\d", "A digit"))
        Items.Add(New RegexItem("\D", "Anything but a digit"))
        Items.Add(New RegexItem("\s", "A space, tab or line break"))
        Items.Add(New RegexItem("\S", "Anything but white space"))
        Items.Add(New RegexItem("\w", "A letter, digit or underscore"))
        Items.Add(New RegexItem("\W", "Anything but a word character"))
        Items.Add(New RegexItem("\b", "A word boundary"))
        Items.Add(New RegexItem("[:alpha:]", "A letter (inside [ ])"))
        Items.Add(New RegexItem("[:digit:]", "A digit (inside [ ])"))
        Items.Add(New RegexItem("[:alnum:]", "A letter or digit (inside [ ])"))
        Items.Add(New RegexItem("[:punct:]", "A punctuation mark (inside [ ])"))
        Items.Add(New RegexItem("[:space:]", "White space (inside [ ])"))
        Items.Add(New RegexItem("[abc]", "One of a, b or c"))
        Items.Add(New RegexItem("[^abc]", "Anything but a, b or c"))
        Items.Add(New RegexItem("[a-z]", "A lower-case letter"))
        Items.Add(New RegexItem("^", "Start of the string"))
        Items.Add(New RegexItem("$", "End of the string"))
        Items.Add(New RegexItem("*", "The item before, 0 or more times"))
        Items.Add(New RegexItem("+", "The item before, 1 or more times"))
        Items.Add(New RegexItem("?", "The item before, 0 or 1 time"))
        Items.Add(New RegexItem("{n}", "The item before, exactly n times"))
        Items.Add(New RegexItem("{n,m}", "The item before, n to m times"))
        Items.Add(New RegexItem("(ab)", "A group"))
        Items.Add(New RegexItem("a|b", "a or b"))
        Items.Add(New RegexItem("\.", "A full stop itself"))
        lst_Tokens.ItemsSource = Items
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        isApply = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Inserts the token at the caret. Backslashes are written once here; the callers double
    ''' them for R with RecodeRegEx.
    ''' </summary>
    Private Sub lst_Tokens_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            If lst_Tokens.SelectedIndex > -1 Then
                Dim pos As Integer = myEditor.CaretIndex
                Dim tkn As String = CType(lst_Tokens.SelectedItem, RegexItem).Token
                myEditor.Text = myEditor.Text.Insert(pos, tkn)
                myEditor.CaretIndex = pos + tkn.Length
                myEditor.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Row type for the list; the GridView columns bind by Token and Name.
    ''' </summary>
    Public Class RegexItem
        Private m_token As String
        Private m_name As String

        Public Property Token As String
            Get
                Return m_token
            End Get
            Set(value As String)
                m_token = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property

        Sub New(ByVal Token As String, ByVal Name As String)
            m_token = Token
            m_name = Name
        End Sub
    End Class
End Class
