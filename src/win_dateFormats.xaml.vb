Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Reference list of the R date format codes (strftime). Opened with Show; nothing is read back.
''' </summary>
Public Class win_dateFormats

    ''' <summary>
    ''' The Example strings agree with one another: composite codes such as %D, %F, %R and %T read
    ''' as the matching single-code examples joined with separators.
    ''' </summary>
    Private Sub win_dateFormats_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim Items As New List(Of FormatItem)
        Items.Add(New FormatItem("%d", "Day of the month, 01-31", "31"))
        ' Same value as %d; %e pads a one-digit day with a space where %d uses a zero.
        Items.Add(New FormatItem("%e", "Day of the month, 1-31, space padded", "31"))
        Items.Add(New FormatItem("%j", "Day of the year, 001-366", "031"))
        ' Names from %a, %A, %b, %B and %p follow the R session's locale, so the examples are
        ' English forms.
        Items.Add(New FormatItem("%a", "Abbreviated weekday name", "Thu"))
        Items.Add(New FormatItem("%A", "Full weekday name", "Thursday"))
        ' %u and %w differ only for Sunday, which is 7 under %u and 0 under %w.
        Items.Add(New FormatItem("%u", "Weekday, 1-7, Monday is 1", "4"))
        Items.Add(New FormatItem("%w", "Weekday, 0-6, Sunday is 0", "4"))
        Items.Add(New FormatItem("%U", "Week of the year, 00-53, Sunday starts the week", "04"))
        Items.Add(New FormatItem("%W", "Week of the year, 00-53, Monday starts the week", "04"))
        ' Can differ from %U and %W, as the example shows, because ISO weeks start on Monday and
        ' week 01 is the one holding the year's first Thursday.
        Items.Add(New FormatItem("%V", "ISO 8601 week of the year, 01-53", "05"))
        Items.Add(New FormatItem("%m", "Month, 01-12", "01"))
        Items.Add(New FormatItem("%b", "Abbreviated month name", "Jan"))
        Items.Add(New FormatItem("%B", "Full month name", "January"))
        Items.Add(New FormatItem("%y", "Year without century, 00-99", "13"))
        Items.Add(New FormatItem("%Y", "Year with century", "2013"))
        Items.Add(New FormatItem("%C", "Century", "20"))
        Items.Add(New FormatItem("%H", "Hour, 00-23", "14"))
        Items.Add(New FormatItem("%I", "Hour, 01-12", "02"))
        Items.Add(New FormatItem("%p", "AM or PM", "PM"))
        Items.Add(New FormatItem("%M", "Minute, 00-59", "05"))
        ' The range goes past 59 to allow for leap seconds.
        Items.Add(New FormatItem("%S", "Second, 00-61", "09"))
        ' Both time zone rows depend on the zone the R session runs in.
        Items.Add(New FormatItem("%Z", "Time zone abbreviation", "CET"))
        Items.Add(New FormatItem("%z", "Offset from UTC", "+0100"))
        Items.Add(New FormatItem("%D", "Date as %m/%d/%y", "01/31/13"))
        Items.Add(New FormatItem("%F", "Date as %Y-%m-%d", "2013-01-31"))
        Items.Add(New FormatItem("%R", "Time as %H:%M", "14:05"))
        Items.Add(New FormatItem("%T", "Time as %H:%M:%S", "14:05:09"))
        ' The example is one locale's form; other locales order the parts differently.
        Items.Add(New FormatItem("%x", "Date in the locale's form", "31/01/2013"))
        Items.Add(New FormatItem("%X", "Time in the locale's form", "14:05:09"))
        ' A literal percent in a format must be written doubled, since a single % starts a code.
        Items.Add(New FormatItem("%%", "A percent sign", "%"))
        lst_Formats.ItemsSource = Items
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Row type for the list; the GridView columns bind by Code, Name and Example.
    ''' </summary>
    Public Class FormatItem
        Private m_code As String
        Private m_name As String
        Private m_example As String

        Public Property Code As String
            Get
                Return m_code
            End Get
            Set(value As String)
                m_code = value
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

        Public Property Example As String
            Get
                Return m_example
            End Get
            Set(value As String)
                m_example = value
            End Set
        End Property

        ''' <summary>
        ''' Argument order is Code, Name, Example, matching each Add call above.
        ''' </summary>
        Sub New(ByVal Code As String, ByVal Name As String, ByVal Example As String)
            m_code = Code
            m_name = Name
            m_example = Example
        End Sub
    End Class
End Class
