' WPF window holding a list of emoji items, a first-load flag, a mode defaulting to "emoji", and
' result fields that start unapplied and empty.
Partial Public Class win_EmojiSelection
    Inherits System.Windows.Window

    Dim EmojiList As New List(Of EmojiItem)
    Dim firstLoad As Boolean = True
    Public mode = "emoji"

    Public IsApplied As Boolean = False
    Public EmojiCode As String = ""

    Friend WithEvents txt_Filter As System.Windows.Controls.TextBox
    Friend WithEvents lst_Emojis As System.Windows.Controls.ListView

    ''' <summary>
    ''' InitializeComponent builds the window's controls from its XAML markup.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
