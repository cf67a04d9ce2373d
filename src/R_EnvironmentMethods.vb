Public Class R_Functions
    Public Property Library As String 'Library type
    Public Property Command As String 'Command name
    Public Property Parameters As String 'Parametr name
    Public Property Description As String 'Command description
    Public Property InludeDialog As Boolean = False 'Determine the appearance of the command line
    'Provide information if an icon should or should not be shown in a command line
    Public ReadOnly Property ImgVisibility As System.Windows.Visibility
        Get
            ' Collapsed rather than Hidden, so a command without a dialog takes no space for the
            ' icon.
            Dim IVisibility As Windows.Visibility
            'If the command does not contain a dialog, hide the icon
            If (InludeDialog = True) Then IVisibility = Windows.Visibility.Visible Else IVisibility = Windows.Visibility.Collapsed
            Return IVisibility
        End Get
    End Property

    ''' <summary>
    ''' Joins the library and command with "|", so "stats" and "lm" give "stats|lm". VB's &amp;
    ''' treats Nothing as an empty string, so a missing library gives "|lm".
    ''' </summary>
    Public ReadOnly Property FunCall As String
        Get
            Return Library & "|" & Command
        End Get
    End Property
    Sub New(ByVal Libr As String, ByVal Comm As String, ByVal Parr As String, ByVal Desc As String, ByVal Dialog As Boolean)
        Library = Libr
        Command = Comm
        InludeDialog = Dialog
        Parameters = Parr
        Description = Desc

    End Sub

End Class
''' <summary>
''' Class that stores information about the color
''' </summary>
Public Class R_Color
    Public Property Name As String
    Public Property Color As System.Windows.Media.Color
    Sub New(ByVal Name As String, ByVal Color As System.Windows.Media.Color)
        Me.Name = Name
        Me.Color = Color
    End Sub
    'Returns solid background color
    Public ReadOnly Property myBackground As System.Windows.Media.SolidColorBrush
        Get
            ' A new brush is built on each read from the current Color.
            Dim myColor As New System.Windows.Media.SolidColorBrush(Me.Color)
            Return myColor
        End Get
    End Property
End Class
