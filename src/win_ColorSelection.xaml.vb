' Shows a picker window listing a fixed catalogue of named RGB colours, lets the user build a
' comma-separated list of quoted colour names, and hands that list back as text. The Loaded event
' fills the catalogue into the nested R_Color records and binds them to myList, and it also queues
' a one-off height clamp on the dispatcher. Typing in txt_filter rebinds myList to a filtered
' subset of the same records. Double-clicking appends the selected name to txt, and the two
' buttons close the window. Only the apply button sets IsApply and ReturnCode, so those two fields
' are the window's result once it has closed.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading

''' <summary>
''' Code-behind for the picker window. The m_AllColors catalogue, the txt text box and the two
''' public result fields are the state shared between its handlers.
''' </summary>
Public Class win_ColorSelection
    ''' <summary>
    ''' Plain record pairing a display name with a colour value. Instances are created once in
    ''' colors_Loaded and shared by reference between m_AllColors and any filtered list, so a change
    ''' made through one list is seen through the other.
    ''' </summary>
    Public Class R_Color

        ''' <summary>
        ''' Backing field for Name. It is set by the constructor or the setter and returned
        ''' unchanged, with no trimming or case folding.
        ''' </summary>
        Private m_Name As String
        ''' <summary>
        ''' Backing field for Color. Color is a value type, so the getter returns a copy and
        ''' changing that copy does not touch the stored value.
        ''' </summary>
        Private m_Color As Color

        ''' <summary>
        ''' The double-click handler reads this text and wraps it in quotes, and the filter matches
        ''' against it, so any name stored here becomes the text that ends up in ReturnCode.
        ''' </summary>
        Property Name As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        ''' <summary>
        ''' Raw colour value for the entry. Apart from being stored, it is only read by myBackground
        ''' to build a brush.
        ''' </summary>
        Property Color As Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As Color)
                m_Color = value
            End Set
        End Property

        ''' <summary>
        ''' Stores both arguments as given, with no validation or normalisation. The catalogue's
        ''' lowercase names are therefore what the case-sensitive filter and the output text see.
        ''' </summary>
        Sub New(ByVal Name As String, ByVal Color As Color)
            m_Name = Name
            m_Color = Color
        End Sub


        ''' <summary>
        ''' Builds a brand-new SolidColorBrush from the current colour on every read, so two reads
        ''' give two distinct brush objects. The class raises no change notification, so a display
        ''' bound to this value is not refreshed if Color is changed later.
        ''' </summary>
        Public ReadOnly Property myBackground As SolidColorBrush
            Get
                Return New SolidColorBrush(m_Color)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Master catalogue in display order. colors_Loaded appends to it and the filter reads it, but
    ''' the filter never changes it, so clearing the filter rebinds this exact list. It is a plain
    ''' List, so items added after it has been bound do not show until ItemsSource is assigned
    ''' again.
    ''' </summary>
    Public m_AllColors As New List(Of R_Color)

    ''' <summary>
    ''' Result flag that stays False unless the apply button runs. Closing through Button1 or by any
    ''' other route leaves it False, which tells a cancelled dialog apart from an applied one.
    ''' </summary>
    Public IsApply As Boolean = False
    ''' <summary>
    ''' Result text that starts empty and is written only by the apply button. It therefore holds
    ''' the wrapped list only when IsApply is True.
    ''' </summary>
    Public ReturnCode As String = ""
    ''' <summary>
    ''' Guard so the height clamp in the Loaded handler is queued only on the first Loaded event. It
    ''' is set to False right after the clamp is queued.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' Appends the currently selected catalogue entry to txt as a quoted name, so repeated
    ''' double-clicks build a list. It reads SelectedItem rather than the clicked element, so the
    ''' appended entry is whatever the list considers selected when the event fires.
    ''' </summary>
    Private Sub myList_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Try
            ' If nothing is selected, SelectedItem is Nothing and c.Name on the next lines throws
            ' a NullReferenceException. The empty Catch swallows it, so txt is left unchanged.
            Dim c As R_Color = myList.SelectedItem

            ' An empty box gets the name alone, and a non-empty box gets a comma and a space
            ' first. That keeps a separator out of the front of the list. Whitespace-only text
            ' counts as non-empty here.
            If txt.Text <> "" Then
                ' Chr(34) is the double-quote character. With txt holding "red" (quotes included),
                ' double-clicking blue gives "red", "blue". Nothing prevents the same name being
                ' added twice, and text the user typed by hand is kept as it stands.
                txt.Text = txt.Text & ", " & Chr(34) & c.Name & Chr(34)
            Else
                ' First entry in an empty box. Double-clicking red yields the seven characters
                ' "red", quotes included.
                txt.Text = Chr(34) & c.Name & Chr(34)
            End If

        Catch tx As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Cancel path: closes without touching IsApply or ReturnCode, so they keep False and the empty
    ''' string.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Apply path: wraps whatever txt holds, hand-typed text included, and closes. The catalogue
    ''' does not check the contents.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        Try
            ' Set before Close so the flag is already True by the time the window has closed.
            IsApply = True
            ' Wraps the box text in c( and ). For example, "red", "blue" becomes c("red", "blue").
            ' An empty box gives c(), so IsApply True does not guarantee that any colour was
            ' chosen.
            ReturnCode = "c(" & txt.Text & ")"
            ' Closing comes last so that both result fields are already set when it runs.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ActualHeight only holds the laid-out size once layout has run, which is why the clamp is
    ''' queued from Loaded to run after the list is filled and laid out. It checks the height from
    ''' that layout pass.
    ''' </summary>
    Private Sub win_ColorSelection_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        Try
            If FirstLoad = True Then
                ' A dispatcher item at Loaded priority runs only after the current Loaded event
                ' handling has returned. The catalogue binding in colors_Loaded has therefore
                ' already happened when the lambda checks the height.
                Dispatcher.BeginInvoke(DispatcherPriority.Loaded, New Action(Sub()
                    ' ActualHeight is in device-independent units. For example, a window that lays
                    ' out at 720 is cut to 500, while one at 430 is left as it is.
                    If Me.ActualHeight > 500 Then
                        ' SizeToContent is switched to Manual before Height is set, so the fixed
                        ' 500 is kept and the window does not size itself to its content again.
                        Me.SizeToContent = Windows.SizeToContent.Manual
                        Me.Height = 500
                    End If
                End Sub))
                ' Cleared right after queuing, so a later Loaded event does not queue a second
                ' clamp.
                FirstLoad = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills m_AllColors with the hard-coded catalogue, one FromRgb entry per name with full
    ''' opacity, and then binds it to myList. Entries appear in the order they are added. If an
    ''' exception occurs partway through, it is swallowed and ItemsSource stays unset, so the list
    ''' shows nothing.
    ''' </summary>
    Private Sub colors_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' white is added ahead of the alphabetical run that starts on the next line, so it is
            ' listed first even though whitesmoke and the other w names come near the end.
            m_AllColors.Add(New R_Color("white", Color.FromRgb(255, 255, 255)))
            ' From here the names run in alphabetical order through yellowgreen. To keep the list
            ' sorted, a new entry has to go at its alphabetical position.
            m_AllColors.Add(New R_Color("aliceblue", Color.FromRgb(240, 248, 255)))
            m_AllColors.Add(New R_Color("antiquewhite", Color.FromRgb(250, 235, 215)))
            ' The numbered variants are brightness steps of one hue. Across suffixes 1 to 4 the
            ' strongest channel usually runs 255, 238, 205, 139, as in antiquewhite1 to
            ' antiquewhite4.
            m_AllColors.Add(New R_Color("antiquewhite1", Color.FromRgb(255, 239, 219)))
            m_AllColors.Add(New R_Color("antiquewhite2", Color.FromRgb(238, 223, 204)))
            m_AllColors.Add(New R_Color("antiquewhite3", Color.FromRgb(205, 192, 176)))
            m_AllColors.Add(New R_Color("antiquewhite4", Color.FromRgb(139, 131, 120)))
            m_AllColors.Add(New R_Color("aquamarine", Color.FromRgb(127, 255, 212)))
            ' aquamarine1 has exactly the same RGB as aquamarine. Many families work this way,
            ' with suffix 1 repeating the unsuffixed entry, but not all of them do.
            m_AllColors.Add(New R_Color("aquamarine1", Color.FromRgb(127, 255, 212)))
            m_AllColors.Add(New R_Color("aquamarine2", Color.FromRgb(118, 238, 198)))
            m_AllColors.Add(New R_Color("aquamarine3", Color.FromRgb(102, 205, 170)))
            m_AllColors.Add(New R_Color("aquamarine4", Color.FromRgb(69, 139, 116)))
            m_AllColors.Add(New R_Color("azure", Color.FromRgb(240, 255, 255)))
            m_AllColors.Add(New R_Color("azure1", Color.FromRgb(240, 255, 255)))
            m_AllColors.Add(New R_Color("azure2", Color.FromRgb(224, 238, 238)))
            m_AllColors.Add(New R_Color("azure3", Color.FromRgb(193, 205, 205)))
            m_AllColors.Add(New R_Color("azure4", Color.FromRgb(131, 139, 139)))
            m_AllColors.Add(New R_Color("beige", Color.FromRgb(245, 245, 220)))
            m_AllColors.Add(New R_Color("bisque", Color.FromRgb(255, 228, 196)))
            m_AllColors.Add(New R_Color("bisque1", Color.FromRgb(255, 228, 196)))
            m_AllColors.Add(New R_Color("bisque2", Color.FromRgb(238, 213, 183)))
            m_AllColors.Add(New R_Color("bisque3", Color.FromRgb(205, 183, 158)))
            m_AllColors.Add(New R_Color("bisque4", Color.FromRgb(139, 125, 107)))
            ' black is 0, 0, 0, the same value that grey0 gets later. Distinct names may share a
            ' colour.
            m_AllColors.Add(New R_Color("black", Color.FromRgb(0, 0, 0)))
            m_AllColors.Add(New R_Color("blanchedalmond", Color.FromRgb(255, 235, 205)))
            ' blue to blue4 show the step pattern in a single channel: blue 255, 238, 205, then
            ' 139, with red and green at zero.
            m_AllColors.Add(New R_Color("blue", Color.FromRgb(0, 0, 255)))
            m_AllColors.Add(New R_Color("blue1", Color.FromRgb(0, 0, 255)))
            m_AllColors.Add(New R_Color("blue2", Color.FromRgb(0, 0, 238)))
            m_AllColors.Add(New R_Color("blue3", Color.FromRgb(0, 0, 205)))
            m_AllColors.Add(New R_Color("blue4", Color.FromRgb(0, 0, 139)))
            m_AllColors.Add(New R_Color("blueviolet", Color.FromRgb(138, 43, 226)))
            m_AllColors.Add(New R_Color("brown", Color.FromRgb(165, 42, 42)))
            ' Unlike the aquamarine family, brown1 differs from brown: 255, 64, 64 against 165,
            ' 42, 42. The unsuffixed entry is not always step 1 of its family.
            m_AllColors.Add(New R_Color("brown1", Color.FromRgb(255, 64, 64)))
            m_AllColors.Add(New R_Color("brown2", Color.FromRgb(238, 59, 59)))
            m_AllColors.Add(New R_Color("brown3", Color.FromRgb(205, 51, 51)))
            m_AllColors.Add(New R_Color("brown4", Color.FromRgb(139, 35, 35)))
            m_AllColors.Add(New R_Color("burlywood", Color.FromRgb(222, 184, 135)))
            m_AllColors.Add(New R_Color("burlywood1", Color.FromRgb(255, 211, 155)))
            m_AllColors.Add(New R_Color("burlywood2", Color.FromRgb(238, 197, 145)))
            m_AllColors.Add(New R_Color("burlywood3", Color.FromRgb(205, 170, 125)))
            m_AllColors.Add(New R_Color("burlywood4", Color.FromRgb(139, 115, 85)))
            m_AllColors.Add(New R_Color("cadetblue", Color.FromRgb(95, 158, 160)))
            m_AllColors.Add(New R_Color("cadetblue1", Color.FromRgb(152, 245, 255)))
            m_AllColors.Add(New R_Color("cadetblue2", Color.FromRgb(142, 229, 238)))
            m_AllColors.Add(New R_Color("cadetblue3", Color.FromRgb(122, 197, 205)))
            m_AllColors.Add(New R_Color("cadetblue4", Color.FromRgb(83, 134, 139)))
            m_AllColors.Add(New R_Color("chartreuse", Color.FromRgb(127, 255, 0)))
            m_AllColors.Add(New R_Color("chartreuse1", Color.FromRgb(127, 255, 0)))
            m_AllColors.Add(New R_Color("chartreuse2", Color.FromRgb(118, 238, 0)))
            m_AllColors.Add(New R_Color("chartreuse3", Color.FromRgb(102, 205, 0)))
            m_AllColors.Add(New R_Color("chartreuse4", Color.FromRgb(69, 139, 0)))
            m_AllColors.Add(New R_Color("chocolate", Color.FromRgb(210, 105, 30)))
            m_AllColors.Add(New R_Color("chocolate1", Color.FromRgb(255, 127, 36)))
            m_AllColors.Add(New R_Color("chocolate2", Color.FromRgb(238, 118, 33)))
            m_AllColors.Add(New R_Color("chocolate3", Color.FromRgb(205, 102, 29)))
            m_AllColors.Add(New R_Color("chocolate4", Color.FromRgb(139, 69, 19)))
            m_AllColors.Add(New R_Color("coral", Color.FromRgb(255, 127, 80)))
            m_AllColors.Add(New R_Color("coral1", Color.FromRgb(255, 114, 86)))
            m_AllColors.Add(New R_Color("coral2", Color.FromRgb(238, 106, 80)))
            m_AllColors.Add(New R_Color("coral3", Color.FromRgb(205, 91, 69)))
            m_AllColors.Add(New R_Color("coral4", Color.FromRgb(139, 62, 47)))
            m_AllColors.Add(New R_Color("cornflowerblue", Color.FromRgb(100, 149, 237)))
            m_AllColors.Add(New R_Color("cornsilk", Color.FromRgb(255, 248, 220)))
            m_AllColors.Add(New R_Color("cornsilk1", Color.FromRgb(255, 248, 220)))
            m_AllColors.Add(New R_Color("cornsilk2", Color.FromRgb(238, 232, 205)))
            m_AllColors.Add(New R_Color("cornsilk3", Color.FromRgb(205, 200, 177)))
            m_AllColors.Add(New R_Color("cornsilk4", Color.FromRgb(139, 136, 120)))
            m_AllColors.Add(New R_Color("cyan", Color.FromRgb(0, 255, 255)))
            m_AllColors.Add(New R_Color("cyan1", Color.FromRgb(0, 255, 255)))
            m_AllColors.Add(New R_Color("cyan2", Color.FromRgb(0, 238, 238)))
            m_AllColors.Add(New R_Color("cyan3", Color.FromRgb(0, 205, 205)))
            m_AllColors.Add(New R_Color("cyan4", Color.FromRgb(0, 139, 139)))
            ' darkblue is 0, 0, 139, identical to blue4 above.
            m_AllColors.Add(New R_Color("darkblue", Color.FromRgb(0, 0, 139)))
            ' darkcyan is 0, 139, 139, identical to cyan4 above.
            m_AllColors.Add(New R_Color("darkcyan", Color.FromRgb(0, 139, 139)))
            m_AllColors.Add(New R_Color("darkgoldenrod", Color.FromRgb(184, 134, 11)))
            m_AllColors.Add(New R_Color("darkgoldenrod1", Color.FromRgb(255, 185, 15)))
            m_AllColors.Add(New R_Color("darkgoldenrod2", Color.FromRgb(238, 173, 14)))
            m_AllColors.Add(New R_Color("darkgoldenrod3", Color.FromRgb(205, 149, 12)))
            m_AllColors.Add(New R_Color("darkgoldenrod4", Color.FromRgb(139, 101, 8)))
            ' darkgray and darkgrey below are both 169, 169, 169. Both spellings are listed, so a
            ' filter on either spelling finds the entry.
            m_AllColors.Add(New R_Color("darkgray", Color.FromRgb(169, 169, 169)))
            m_AllColors.Add(New R_Color("darkgreen", Color.FromRgb(0, 100, 0)))
            m_AllColors.Add(New R_Color("darkgrey", Color.FromRgb(169, 169, 169)))
            m_AllColors.Add(New R_Color("darkkhaki", Color.FromRgb(189, 183, 107)))
            m_AllColors.Add(New R_Color("darkmagenta", Color.FromRgb(139, 0, 139)))
            m_AllColors.Add(New R_Color("darkolivegreen", Color.FromRgb(85, 107, 47)))
            m_AllColors.Add(New R_Color("darkolivegreen1", Color.FromRgb(202, 255, 112)))
            m_AllColors.Add(New R_Color("darkolivegreen2", Color.FromRgb(188, 238, 104)))
            m_AllColors.Add(New R_Color("darkolivegreen3", Color.FromRgb(162, 205, 90)))
            m_AllColors.Add(New R_Color("darkolivegreen4", Color.FromRgb(110, 139, 61)))
            m_AllColors.Add(New R_Color("darkorange", Color.FromRgb(255, 140, 0)))
            m_AllColors.Add(New R_Color("darkorange1", Color.FromRgb(255, 127, 0)))
            m_AllColors.Add(New R_Color("darkorange2", Color.FromRgb(238, 118, 0)))
            m_AllColors.Add(New R_Color("darkorange3", Color.FromRgb(205, 102, 0)))
            m_AllColors.Add(New R_Color("darkorange4", Color.FromRgb(139, 69, 0)))
            m_AllColors.Add(New R_Color("darkorchid", Color.FromRgb(153, 50, 204)))
            m_AllColors.Add(New R_Color("darkorchid1", Color.FromRgb(191, 62, 255)))
            m_AllColors.Add(New R_Color("darkorchid2", Color.FromRgb(178, 58, 238)))
            m_AllColors.Add(New R_Color("darkorchid3", Color.FromRgb(154, 50, 205)))
            m_AllColors.Add(New R_Color("darkorchid4", Color.FromRgb(104, 34, 139)))
            ' darkred is 139, 0, 0, the same value red4 gets later.
            m_AllColors.Add(New R_Color("darkred", Color.FromRgb(139, 0, 0)))
            m_AllColors.Add(New R_Color("darksalmon", Color.FromRgb(233, 150, 122)))
            m_AllColors.Add(New R_Color("darkseagreen", Color.FromRgb(143, 188, 143)))
            m_AllColors.Add(New R_Color("darkseagreen1", Color.FromRgb(193, 255, 193)))
            m_AllColors.Add(New R_Color("darkseagreen2", Color.FromRgb(180, 238, 180)))
            m_AllColors.Add(New R_Color("darkseagreen3", Color.FromRgb(155, 205, 155)))
            m_AllColors.Add(New R_Color("darkseagreen4", Color.FromRgb(105, 139, 105)))
            m_AllColors.Add(New R_Color("darkslateblue", Color.FromRgb(72, 61, 139)))
            ' darkslategray and darkslategrey further down share 47, 79, 79, while the numbered
            ' darkslategray1 to darkslategray4 are much lighter, starting at 151, 255, 255.
            m_AllColors.Add(New R_Color("darkslategray", Color.FromRgb(47, 79, 79)))
            m_AllColors.Add(New R_Color("darkslategray1", Color.FromRgb(151, 255, 255)))
            m_AllColors.Add(New R_Color("darkslategray2", Color.FromRgb(141, 238, 238)))
            m_AllColors.Add(New R_Color("darkslategray3", Color.FromRgb(121, 205, 205)))
            m_AllColors.Add(New R_Color("darkslategray4", Color.FromRgb(82, 139, 139)))
            m_AllColors.Add(New R_Color("darkslategrey", Color.FromRgb(47, 79, 79)))
            m_AllColors.Add(New R_Color("darkturquoise", Color.FromRgb(0, 206, 209)))
            m_AllColors.Add(New R_Color("darkviolet", Color.FromRgb(148, 0, 211)))
            m_AllColors.Add(New R_Color("deeppink", Color.FromRgb(255, 20, 147)))
            m_AllColors.Add(New R_Color("deeppink1", Color.FromRgb(255, 20, 147)))
            m_AllColors.Add(New R_Color("deeppink2", Color.FromRgb(238, 18, 137)))
            m_AllColors.Add(New R_Color("deeppink3", Color.FromRgb(205, 16, 118)))
            m_AllColors.Add(New R_Color("deeppink4", Color.FromRgb(139, 10, 80)))
            m_AllColors.Add(New R_Color("deepskyblue", Color.FromRgb(0, 191, 255)))
            m_AllColors.Add(New R_Color("deepskyblue1", Color.FromRgb(0, 191, 255)))
            m_AllColors.Add(New R_Color("deepskyblue2", Color.FromRgb(0, 178, 238)))
            m_AllColors.Add(New R_Color("deepskyblue3", Color.FromRgb(0, 154, 205)))
            m_AllColors.Add(New R_Color("deepskyblue4", Color.FromRgb(0, 104, 139)))
            ' dimgray and dimgrey are both 105, 105, 105, which is also the value of grey41 in the
            ' numbered ramp.
            m_AllColors.Add(New R_Color("dimgray", Color.FromRgb(105, 105, 105)))
            m_AllColors.Add(New R_Color("dimgrey", Color.FromRgb(105, 105, 105)))
            m_AllColors.Add(New R_Color("dodgerblue", Color.FromRgb(30, 144, 255)))
            m_AllColors.Add(New R_Color("dodgerblue1", Color.FromRgb(30, 144, 255)))
            m_AllColors.Add(New R_Color("dodgerblue2", Color.FromRgb(28, 134, 238)))
            m_AllColors.Add(New R_Color("dodgerblue3", Color.FromRgb(24, 116, 205)))
            m_AllColors.Add(New R_Color("dodgerblue4", Color.FromRgb(16, 78, 139)))
            m_AllColors.Add(New R_Color("firebrick", Color.FromRgb(178, 34, 34)))
            m_AllColors.Add(New R_Color("firebrick1", Color.FromRgb(255, 48, 48)))
            m_AllColors.Add(New R_Color("firebrick2", Color.FromRgb(238, 44, 44)))
            m_AllColors.Add(New R_Color("firebrick3", Color.FromRgb(205, 38, 38)))
            m_AllColors.Add(New R_Color("firebrick4", Color.FromRgb(139, 26, 26)))
            m_AllColors.Add(New R_Color("floralwhite", Color.FromRgb(255, 250, 240)))
            m_AllColors.Add(New R_Color("forestgreen", Color.FromRgb(34, 139, 34)))
            m_AllColors.Add(New R_Color("gainsboro", Color.FromRgb(220, 220, 220)))
            m_AllColors.Add(New R_Color("ghostwhite", Color.FromRgb(248, 248, 255)))
            m_AllColors.Add(New R_Color("gold", Color.FromRgb(255, 215, 0)))
            m_AllColors.Add(New R_Color("gold1", Color.FromRgb(255, 215, 0)))
            m_AllColors.Add(New R_Color("gold2", Color.FromRgb(238, 201, 0)))
            m_AllColors.Add(New R_Color("gold3", Color.FromRgb(205, 173, 0)))
            m_AllColors.Add(New R_Color("gold4", Color.FromRgb(139, 117, 0)))
            m_AllColors.Add(New R_Color("goldenrod", Color.FromRgb(218, 165, 32)))
            m_AllColors.Add(New R_Color("goldenrod1", Color.FromRgb(255, 193, 37)))
            m_AllColors.Add(New R_Color("goldenrod2", Color.FromRgb(238, 180, 34)))
            m_AllColors.Add(New R_Color("goldenrod3", Color.FromRgb(205, 155, 29)))
            m_AllColors.Add(New R_Color("goldenrod4", Color.FromRgb(139, 105, 20)))
            ' green is 0, 255, 0, the full green channel, the same as green1.
            m_AllColors.Add(New R_Color("green", Color.FromRgb(0, 255, 0)))
            m_AllColors.Add(New R_Color("green1", Color.FromRgb(0, 255, 0)))
            m_AllColors.Add(New R_Color("green2", Color.FromRgb(0, 238, 0)))
            m_AllColors.Add(New R_Color("green3", Color.FromRgb(0, 205, 0)))
            m_AllColors.Add(New R_Color("green4", Color.FromRgb(0, 139, 0)))
            m_AllColors.Add(New R_Color("greenyellow", Color.FromRgb(173, 255, 47)))
            ' The bare grey is 190, 190, 190, which is not one of the values in the numbered ramp
            ' that follows.
            m_AllColors.Add(New R_Color("grey", Color.FromRgb(190, 190, 190)))
            ' grey0 to grey100 run from 0 to 255, rising by 2 or 3 per step. For example, grey1 is
            ' 3, grey2 is 5 and grey3 is 8.
            m_AllColors.Add(New R_Color("grey0", Color.FromRgb(0, 0, 0)))
            m_AllColors.Add(New R_Color("grey1", Color.FromRgb(3, 3, 3)))
            m_AllColors.Add(New R_Color("grey2", Color.FromRgb(5, 5, 5)))
            m_AllColors.Add(New R_Color("grey3", Color.FromRgb(8, 8, 8)))
            m_AllColors.Add(New R_Color("grey4", Color.FromRgb(10, 10, 10)))
            m_AllColors.Add(New R_Color("grey5", Color.FromRgb(13, 13, 13)))
            m_AllColors.Add(New R_Color("grey6", Color.FromRgb(15, 15, 15)))
            m_AllColors.Add(New R_Color("grey7", Color.FromRgb(18, 18, 18)))
            m_AllColors.Add(New R_Color("grey8", Color.FromRgb(20, 20, 20)))
            m_AllColors.Add(New R_Color("grey9", Color.FromRgb(23, 23, 23)))
            m_AllColors.Add(New R_Color("grey10", Color.FromRgb(26, 26, 26)))
            m_AllColors.Add(New R_Color("grey11", Color.FromRgb(28, 28, 28)))
            m_AllColors.Add(New R_Color("grey12", Color.FromRgb(31, 31, 31)))
            m_AllColors.Add(New R_Color("grey13", Color.FromRgb(33, 33, 33)))
            m_AllColors.Add(New R_Color("grey14", Color.FromRgb(36, 36, 36)))
            m_AllColors.Add(New R_Color("grey15", Color.FromRgb(38, 38, 38)))
            m_AllColors.Add(New R_Color("grey16", Color.FromRgb(41, 41, 41)))
            m_AllColors.Add(New R_Color("grey17", Color.FromRgb(43, 43, 43)))
            m_AllColors.Add(New R_Color("grey18", Color.FromRgb(46, 46, 46)))
            m_AllColors.Add(New R_Color("grey19", Color.FromRgb(48, 48, 48)))
            m_AllColors.Add(New R_Color("grey20", Color.FromRgb(51, 51, 51)))
            m_AllColors.Add(New R_Color("grey21", Color.FromRgb(54, 54, 54)))
            m_AllColors.Add(New R_Color("grey22", Color.FromRgb(56, 56, 56)))
            m_AllColors.Add(New R_Color("grey23", Color.FromRgb(59, 59, 59)))
            m_AllColors.Add(New R_Color("grey24", Color.FromRgb(61, 61, 61)))
            m_AllColors.Add(New R_Color("grey25", Color.FromRgb(64, 64, 64)))
            m_AllColors.Add(New R_Color("grey26", Color.FromRgb(66, 66, 66)))
            m_AllColors.Add(New R_Color("grey27", Color.FromRgb(69, 69, 69)))
            m_AllColors.Add(New R_Color("grey28", Color.FromRgb(71, 71, 71)))
            m_AllColors.Add(New R_Color("grey29", Color.FromRgb(74, 74, 74)))
            m_AllColors.Add(New R_Color("grey30", Color.FromRgb(77, 77, 77)))
            m_AllColors.Add(New R_Color("grey31", Color.FromRgb(79, 79, 79)))
            m_AllColors.Add(New R_Color("grey32", Color.FromRgb(82, 82, 82)))
            m_AllColors.Add(New R_Color("grey33", Color.FromRgb(84, 84, 84)))
            m_AllColors.Add(New R_Color("grey34", Color.FromRgb(87, 87, 87)))
            m_AllColors.Add(New R_Color("grey35", Color.FromRgb(89, 89, 89)))
            m_AllColors.Add(New R_Color("grey36", Color.FromRgb(92, 92, 92)))
            m_AllColors.Add(New R_Color("grey37", Color.FromRgb(94, 94, 94)))
            m_AllColors.Add(New R_Color("grey38", Color.FromRgb(97, 97, 97)))
            m_AllColors.Add(New R_Color("grey39", Color.FromRgb(99, 99, 99)))
            m_AllColors.Add(New R_Color("grey40", Color.FromRgb(102, 102, 102)))
            m_AllColors.Add(New R_Color("grey41", Color.FromRgb(105, 105, 105)))
            m_AllColors.Add(New R_Color("grey42", Color.FromRgb(107, 107, 107)))
            m_AllColors.Add(New R_Color("grey43", Color.FromRgb(110, 110, 110)))
            m_AllColors.Add(New R_Color("grey44", Color.FromRgb(112, 112, 112)))
            m_AllColors.Add(New R_Color("grey45", Color.FromRgb(115, 115, 115)))
            m_AllColors.Add(New R_Color("grey46", Color.FromRgb(117, 117, 117)))
            m_AllColors.Add(New R_Color("grey47", Color.FromRgb(120, 120, 120)))
            m_AllColors.Add(New R_Color("grey48", Color.FromRgb(122, 122, 122)))
            m_AllColors.Add(New R_Color("grey49", Color.FromRgb(125, 125, 125)))
            ' Midpoint of the ramp: grey50 is 127, 127, 127.
            m_AllColors.Add(New R_Color("grey50", Color.FromRgb(127, 127, 127)))
            m_AllColors.Add(New R_Color("grey51", Color.FromRgb(130, 130, 130)))
            m_AllColors.Add(New R_Color("grey52", Color.FromRgb(133, 133, 133)))
            m_AllColors.Add(New R_Color("grey53", Color.FromRgb(135, 135, 135)))
            m_AllColors.Add(New R_Color("grey54", Color.FromRgb(138, 138, 138)))
            m_AllColors.Add(New R_Color("grey55", Color.FromRgb(140, 140, 140)))
            m_AllColors.Add(New R_Color("grey56", Color.FromRgb(143, 143, 143)))
            m_AllColors.Add(New R_Color("grey57", Color.FromRgb(145, 145, 145)))
            m_AllColors.Add(New R_Color("grey58", Color.FromRgb(148, 148, 148)))
            m_AllColors.Add(New R_Color("grey59", Color.FromRgb(150, 150, 150)))
            m_AllColors.Add(New R_Color("grey60", Color.FromRgb(153, 153, 153)))
            m_AllColors.Add(New R_Color("grey61", Color.FromRgb(156, 156, 156)))
            m_AllColors.Add(New R_Color("grey62", Color.FromRgb(158, 158, 158)))
            m_AllColors.Add(New R_Color("grey63", Color.FromRgb(161, 161, 161)))
            m_AllColors.Add(New R_Color("grey64", Color.FromRgb(163, 163, 163)))
            m_AllColors.Add(New R_Color("grey65", Color.FromRgb(166, 166, 166)))
            m_AllColors.Add(New R_Color("grey66", Color.FromRgb(168, 168, 168)))
            m_AllColors.Add(New R_Color("grey67", Color.FromRgb(171, 171, 171)))
            m_AllColors.Add(New R_Color("grey68", Color.FromRgb(173, 173, 173)))
            m_AllColors.Add(New R_Color("grey69", Color.FromRgb(176, 176, 176)))
            m_AllColors.Add(New R_Color("grey70", Color.FromRgb(179, 179, 179)))
            m_AllColors.Add(New R_Color("grey71", Color.FromRgb(181, 181, 181)))
            m_AllColors.Add(New R_Color("grey72", Color.FromRgb(184, 184, 184)))
            m_AllColors.Add(New R_Color("grey73", Color.FromRgb(186, 186, 186)))
            m_AllColors.Add(New R_Color("grey74", Color.FromRgb(189, 189, 189)))
            m_AllColors.Add(New R_Color("grey75", Color.FromRgb(191, 191, 191)))
            m_AllColors.Add(New R_Color("grey76", Color.FromRgb(194, 194, 194)))
            m_AllColors.Add(New R_Color("grey77", Color.FromRgb(196, 196, 196)))
            m_AllColors.Add(New R_Color("grey78", Color.FromRgb(199, 199, 199)))
            m_AllColors.Add(New R_Color("grey79", Color.FromRgb(201, 201, 201)))
            m_AllColors.Add(New R_Color("grey80", Color.FromRgb(204, 204, 204)))
            m_AllColors.Add(New R_Color("grey81", Color.FromRgb(207, 207, 207)))
            m_AllColors.Add(New R_Color("grey82", Color.FromRgb(209, 209, 209)))
            m_AllColors.Add(New R_Color("grey83", Color.FromRgb(212, 212, 212)))
            m_AllColors.Add(New R_Color("grey84", Color.FromRgb(214, 214, 214)))
            m_AllColors.Add(New R_Color("grey85", Color.FromRgb(217, 217, 217)))
            m_AllColors.Add(New R_Color("grey86", Color.FromRgb(219, 219, 219)))
            m_AllColors.Add(New R_Color("grey87", Color.FromRgb(222, 222, 222)))
            m_AllColors.Add(New R_Color("grey88", Color.FromRgb(224, 224, 224)))
            m_AllColors.Add(New R_Color("grey89", Color.FromRgb(227, 227, 227)))
            m_AllColors.Add(New R_Color("grey90", Color.FromRgb(229, 229, 229)))
            m_AllColors.Add(New R_Color("grey91", Color.FromRgb(232, 232, 232)))
            m_AllColors.Add(New R_Color("grey92", Color.FromRgb(235, 235, 235)))
            m_AllColors.Add(New R_Color("grey93", Color.FromRgb(237, 237, 237)))
            m_AllColors.Add(New R_Color("grey94", Color.FromRgb(240, 240, 240)))
            m_AllColors.Add(New R_Color("grey95", Color.FromRgb(242, 242, 242)))
            m_AllColors.Add(New R_Color("grey96", Color.FromRgb(245, 245, 245)))
            m_AllColors.Add(New R_Color("grey97", Color.FromRgb(247, 247, 247)))
            m_AllColors.Add(New R_Color("grey98", Color.FromRgb(250, 250, 250)))
            m_AllColors.Add(New R_Color("grey99", Color.FromRgb(252, 252, 252)))
            ' grey100 is 255, 255, 255, the same as white at the top of the list.
            m_AllColors.Add(New R_Color("grey100", Color.FromRgb(255, 255, 255)))
            m_AllColors.Add(New R_Color("honeydew", Color.FromRgb(240, 255, 240)))
            m_AllColors.Add(New R_Color("honeydew1", Color.FromRgb(240, 255, 240)))
            m_AllColors.Add(New R_Color("honeydew2", Color.FromRgb(224, 238, 224)))
            m_AllColors.Add(New R_Color("honeydew3", Color.FromRgb(193, 205, 193)))
            m_AllColors.Add(New R_Color("honeydew4", Color.FromRgb(131, 139, 131)))
            ' hotpink and hotpink1 differ only in green, 105 against 110.
            m_AllColors.Add(New R_Color("hotpink", Color.FromRgb(255, 105, 180)))
            m_AllColors.Add(New R_Color("hotpink1", Color.FromRgb(255, 110, 180)))
            m_AllColors.Add(New R_Color("hotpink2", Color.FromRgb(238, 106, 167)))
            m_AllColors.Add(New R_Color("hotpink3", Color.FromRgb(205, 96, 144)))
            m_AllColors.Add(New R_Color("hotpink4", Color.FromRgb(139, 58, 98)))
            m_AllColors.Add(New R_Color("indianred", Color.FromRgb(205, 92, 92)))
            m_AllColors.Add(New R_Color("indianred1", Color.FromRgb(255, 106, 106)))
            m_AllColors.Add(New R_Color("indianred2", Color.FromRgb(238, 99, 99)))
            m_AllColors.Add(New R_Color("indianred3", Color.FromRgb(205, 85, 85)))
            m_AllColors.Add(New R_Color("indianred4", Color.FromRgb(139, 58, 58)))
            m_AllColors.Add(New R_Color("ivory", Color.FromRgb(255, 255, 240)))
            m_AllColors.Add(New R_Color("ivory1", Color.FromRgb(255, 255, 240)))
            m_AllColors.Add(New R_Color("ivory2", Color.FromRgb(238, 238, 224)))
            m_AllColors.Add(New R_Color("ivory3", Color.FromRgb(205, 205, 193)))
            m_AllColors.Add(New R_Color("ivory4", Color.FromRgb(139, 139, 131)))
            m_AllColors.Add(New R_Color("khaki", Color.FromRgb(240, 230, 140)))
            m_AllColors.Add(New R_Color("khaki1", Color.FromRgb(255, 246, 143)))
            m_AllColors.Add(New R_Color("khaki2", Color.FromRgb(238, 230, 133)))
            m_AllColors.Add(New R_Color("khaki3", Color.FromRgb(205, 198, 115)))
            m_AllColors.Add(New R_Color("khaki4", Color.FromRgb(139, 134, 78)))
            m_AllColors.Add(New R_Color("lavender", Color.FromRgb(230, 230, 250)))
            m_AllColors.Add(New R_Color("lavenderblush", Color.FromRgb(255, 240, 245)))
            m_AllColors.Add(New R_Color("lavenderblush1", Color.FromRgb(255, 240, 245)))
            m_AllColors.Add(New R_Color("lavenderblush2", Color.FromRgb(238, 224, 229)))
            m_AllColors.Add(New R_Color("lavenderblush3", Color.FromRgb(205, 193, 197)))
            m_AllColors.Add(New R_Color("lavenderblush4", Color.FromRgb(139, 131, 134)))
            m_AllColors.Add(New R_Color("lawngreen", Color.FromRgb(124, 252, 0)))
            m_AllColors.Add(New R_Color("lemonchiffon", Color.FromRgb(255, 250, 205)))
            m_AllColors.Add(New R_Color("lemonchiffon1", Color.FromRgb(255, 250, 205)))
            m_AllColors.Add(New R_Color("lemonchiffon2", Color.FromRgb(238, 233, 191)))
            m_AllColors.Add(New R_Color("lemonchiffon3", Color.FromRgb(205, 201, 165)))
            m_AllColors.Add(New R_Color("lemonchiffon4", Color.FromRgb(139, 137, 112)))
            m_AllColors.Add(New R_Color("lightblue", Color.FromRgb(173, 216, 230)))
            m_AllColors.Add(New R_Color("lightblue1", Color.FromRgb(191, 239, 255)))
            m_AllColors.Add(New R_Color("lightblue2", Color.FromRgb(178, 223, 238)))
            m_AllColors.Add(New R_Color("lightblue3", Color.FromRgb(154, 192, 205)))
            m_AllColors.Add(New R_Color("lightblue4", Color.FromRgb(104, 131, 139)))
            m_AllColors.Add(New R_Color("lightcoral", Color.FromRgb(240, 128, 128)))
            m_AllColors.Add(New R_Color("lightcyan", Color.FromRgb(224, 255, 255)))
            m_AllColors.Add(New R_Color("lightcyan1", Color.FromRgb(224, 255, 255)))
            m_AllColors.Add(New R_Color("lightcyan2", Color.FromRgb(209, 238, 238)))
            m_AllColors.Add(New R_Color("lightcyan3", Color.FromRgb(180, 205, 205)))
            m_AllColors.Add(New R_Color("lightcyan4", Color.FromRgb(122, 139, 139)))
            ' lightgoldenrod is 238, 221, 130 and lightgoldenrod2 is 238, 220, 130, one unit apart
            ' in green.
            m_AllColors.Add(New R_Color("lightgoldenrod", Color.FromRgb(238, 221, 130)))
            m_AllColors.Add(New R_Color("lightgoldenrod1", Color.FromRgb(255, 236, 139)))
            m_AllColors.Add(New R_Color("lightgoldenrod2", Color.FromRgb(238, 220, 130)))
            m_AllColors.Add(New R_Color("lightgoldenrod3", Color.FromRgb(205, 190, 112)))
            m_AllColors.Add(New R_Color("lightgoldenrod4", Color.FromRgb(139, 129, 76)))
            m_AllColors.Add(New R_Color("lightgoldenrodyellow", Color.FromRgb(250, 250, 210)))
            ' lightgray and lightgrey share 211, 211, 211, the same dual spelling as the darkgray
            ' pair.
            m_AllColors.Add(New R_Color("lightgray", Color.FromRgb(211, 211, 211)))
            m_AllColors.Add(New R_Color("lightgreen", Color.FromRgb(144, 238, 144)))
            m_AllColors.Add(New R_Color("lightgrey", Color.FromRgb(211, 211, 211)))
            m_AllColors.Add(New R_Color("lightpink", Color.FromRgb(255, 182, 193)))
            m_AllColors.Add(New R_Color("lightpink1", Color.FromRgb(255, 174, 185)))
            m_AllColors.Add(New R_Color("lightpink2", Color.FromRgb(238, 162, 173)))
            m_AllColors.Add(New R_Color("lightpink3", Color.FromRgb(205, 140, 149)))
            m_AllColors.Add(New R_Color("lightpink4", Color.FromRgb(139, 95, 101)))
            m_AllColors.Add(New R_Color("lightsalmon", Color.FromRgb(255, 160, 122)))
            m_AllColors.Add(New R_Color("lightsalmon1", Color.FromRgb(255, 160, 122)))
            m_AllColors.Add(New R_Color("lightsalmon2", Color.FromRgb(238, 149, 114)))
            m_AllColors.Add(New R_Color("lightsalmon3", Color.FromRgb(205, 129, 98)))
            m_AllColors.Add(New R_Color("lightsalmon4", Color.FromRgb(139, 87, 66)))
            m_AllColors.Add(New R_Color("lightseagreen", Color.FromRgb(32, 178, 170)))
            m_AllColors.Add(New R_Color("lightskyblue", Color.FromRgb(135, 206, 250)))
            m_AllColors.Add(New R_Color("lightskyblue1", Color.FromRgb(176, 226, 255)))
            m_AllColors.Add(New R_Color("lightskyblue2", Color.FromRgb(164, 211, 238)))
            m_AllColors.Add(New R_Color("lightskyblue3", Color.FromRgb(141, 182, 205)))
            m_AllColors.Add(New R_Color("lightskyblue4", Color.FromRgb(96, 123, 139)))
            m_AllColors.Add(New R_Color("lightslateblue", Color.FromRgb(132, 112, 255)))
            m_AllColors.Add(New R_Color("lightslategray", Color.FromRgb(119, 136, 153)))
            m_AllColors.Add(New R_Color("lightslategrey", Color.FromRgb(119, 136, 153)))
            m_AllColors.Add(New R_Color("lightsteelblue", Color.FromRgb(176, 196, 222)))
            m_AllColors.Add(New R_Color("lightsteelblue1", Color.FromRgb(202, 225, 255)))
            m_AllColors.Add(New R_Color("lightsteelblue2", Color.FromRgb(188, 210, 238)))
            m_AllColors.Add(New R_Color("lightsteelblue3", Color.FromRgb(162, 181, 205)))
            m_AllColors.Add(New R_Color("lightsteelblue4", Color.FromRgb(110, 123, 139)))
            m_AllColors.Add(New R_Color("lightyellow", Color.FromRgb(255, 255, 224)))
            m_AllColors.Add(New R_Color("lightyellow1", Color.FromRgb(255, 255, 224)))
            m_AllColors.Add(New R_Color("lightyellow2", Color.FromRgb(238, 238, 209)))
            m_AllColors.Add(New R_Color("lightyellow3", Color.FromRgb(205, 205, 180)))
            m_AllColors.Add(New R_Color("lightyellow4", Color.FromRgb(139, 139, 122)))
            m_AllColors.Add(New R_Color("limegreen", Color.FromRgb(50, 205, 50)))
            m_AllColors.Add(New R_Color("linen", Color.FromRgb(250, 240, 230)))
            m_AllColors.Add(New R_Color("magenta", Color.FromRgb(255, 0, 255)))
            m_AllColors.Add(New R_Color("magenta1", Color.FromRgb(255, 0, 255)))
            m_AllColors.Add(New R_Color("magenta2", Color.FromRgb(238, 0, 238)))
            m_AllColors.Add(New R_Color("magenta3", Color.FromRgb(205, 0, 205)))
            m_AllColors.Add(New R_Color("magenta4", Color.FromRgb(139, 0, 139)))
            ' maroon is 176, 48, 96, and the numbered maroon1 to maroon4 drop from 255 down to 139
            ' in red.
            m_AllColors.Add(New R_Color("maroon", Color.FromRgb(176, 48, 96)))
            m_AllColors.Add(New R_Color("maroon1", Color.FromRgb(255, 52, 179)))
            m_AllColors.Add(New R_Color("maroon2", Color.FromRgb(238, 48, 167)))
            m_AllColors.Add(New R_Color("maroon3", Color.FromRgb(205, 41, 144)))
            m_AllColors.Add(New R_Color("maroon4", Color.FromRgb(139, 28, 98)))
            m_AllColors.Add(New R_Color("mediumaquamarine", Color.FromRgb(102, 205, 170)))
            m_AllColors.Add(New R_Color("mediumblue", Color.FromRgb(0, 0, 205)))
            m_AllColors.Add(New R_Color("mediumorchid", Color.FromRgb(186, 85, 211)))
            m_AllColors.Add(New R_Color("mediumorchid1", Color.FromRgb(224, 102, 255)))
            m_AllColors.Add(New R_Color("mediumorchid2", Color.FromRgb(209, 95, 238)))
            m_AllColors.Add(New R_Color("mediumorchid3", Color.FromRgb(180, 82, 205)))
            m_AllColors.Add(New R_Color("mediumorchid4", Color.FromRgb(122, 55, 139)))
            m_AllColors.Add(New R_Color("mediumpurple", Color.FromRgb(147, 112, 219)))
            m_AllColors.Add(New R_Color("mediumpurple1", Color.FromRgb(171, 130, 255)))
            m_AllColors.Add(New R_Color("mediumpurple2", Color.FromRgb(159, 121, 238)))
            m_AllColors.Add(New R_Color("mediumpurple3", Color.FromRgb(137, 104, 205)))
            m_AllColors.Add(New R_Color("mediumpurple4", Color.FromRgb(93, 71, 139)))
            m_AllColors.Add(New R_Color("mediumseagreen", Color.FromRgb(60, 179, 113)))
            m_AllColors.Add(New R_Color("mediumslateblue", Color.FromRgb(123, 104, 238)))
            m_AllColors.Add(New R_Color("mediumspringgreen", Color.FromRgb(0, 250, 154)))
            m_AllColors.Add(New R_Color("mediumturquoise", Color.FromRgb(72, 209, 204)))
            m_AllColors.Add(New R_Color("mediumvioletred", Color.FromRgb(199, 21, 133)))
            m_AllColors.Add(New R_Color("midnightblue", Color.FromRgb(25, 25, 112)))
            m_AllColors.Add(New R_Color("mintcream", Color.FromRgb(245, 255, 250)))
            m_AllColors.Add(New R_Color("mistyrose", Color.FromRgb(255, 228, 225)))
            m_AllColors.Add(New R_Color("mistyrose1", Color.FromRgb(255, 228, 225)))
            m_AllColors.Add(New R_Color("mistyrose2", Color.FromRgb(238, 213, 210)))
            m_AllColors.Add(New R_Color("mistyrose3", Color.FromRgb(205, 183, 181)))
            m_AllColors.Add(New R_Color("mistyrose4", Color.FromRgb(139, 125, 123)))
            m_AllColors.Add(New R_Color("moccasin", Color.FromRgb(255, 228, 181)))
            m_AllColors.Add(New R_Color("navajowhite", Color.FromRgb(255, 222, 173)))
            m_AllColors.Add(New R_Color("navajowhite1", Color.FromRgb(255, 222, 173)))
            m_AllColors.Add(New R_Color("navajowhite2", Color.FromRgb(238, 207, 161)))
            m_AllColors.Add(New R_Color("navajowhite3", Color.FromRgb(205, 179, 139)))
            m_AllColors.Add(New R_Color("navajowhite4", Color.FromRgb(139, 121, 94)))
            ' navy and navyblue are both 0, 0, 128.
            m_AllColors.Add(New R_Color("navy", Color.FromRgb(0, 0, 128)))
            m_AllColors.Add(New R_Color("navyblue", Color.FromRgb(0, 0, 128)))
            m_AllColors.Add(New R_Color("oldlace", Color.FromRgb(253, 245, 230)))
            m_AllColors.Add(New R_Color("olivedrab", Color.FromRgb(107, 142, 35)))
            m_AllColors.Add(New R_Color("olivedrab1", Color.FromRgb(192, 255, 62)))
            m_AllColors.Add(New R_Color("olivedrab2", Color.FromRgb(179, 238, 58)))
            m_AllColors.Add(New R_Color("olivedrab3", Color.FromRgb(154, 205, 50)))
            m_AllColors.Add(New R_Color("olivedrab4", Color.FromRgb(105, 139, 34)))
            m_AllColors.Add(New R_Color("orange", Color.FromRgb(255, 165, 0)))
            m_AllColors.Add(New R_Color("orange1", Color.FromRgb(255, 165, 0)))
            m_AllColors.Add(New R_Color("orange2", Color.FromRgb(238, 154, 0)))
            m_AllColors.Add(New R_Color("orange3", Color.FromRgb(205, 133, 0)))
            m_AllColors.Add(New R_Color("orange4", Color.FromRgb(139, 90, 0)))
            m_AllColors.Add(New R_Color("orangered", Color.FromRgb(255, 69, 0)))
            m_AllColors.Add(New R_Color("orangered1", Color.FromRgb(255, 69, 0)))
            m_AllColors.Add(New R_Color("orangered2", Color.FromRgb(238, 64, 0)))
            m_AllColors.Add(New R_Color("orangered3", Color.FromRgb(205, 55, 0)))
            m_AllColors.Add(New R_Color("orangered4", Color.FromRgb(139, 37, 0)))
            m_AllColors.Add(New R_Color("orchid", Color.FromRgb(218, 112, 214)))
            m_AllColors.Add(New R_Color("orchid1", Color.FromRgb(255, 131, 250)))
            m_AllColors.Add(New R_Color("orchid2", Color.FromRgb(238, 122, 233)))
            m_AllColors.Add(New R_Color("orchid3", Color.FromRgb(205, 105, 201)))
            m_AllColors.Add(New R_Color("orchid4", Color.FromRgb(139, 71, 137)))
            m_AllColors.Add(New R_Color("palegoldenrod", Color.FromRgb(238, 232, 170)))
            m_AllColors.Add(New R_Color("palegreen", Color.FromRgb(152, 251, 152)))
            m_AllColors.Add(New R_Color("palegreen1", Color.FromRgb(154, 255, 154)))
            ' palegreen2 is 144, 238, 144, identical to lightgreen above.
            m_AllColors.Add(New R_Color("palegreen2", Color.FromRgb(144, 238, 144)))
            m_AllColors.Add(New R_Color("palegreen3", Color.FromRgb(124, 205, 124)))
            m_AllColors.Add(New R_Color("palegreen4", Color.FromRgb(84, 139, 84)))
            m_AllColors.Add(New R_Color("paleturquoise", Color.FromRgb(175, 238, 238)))
            m_AllColors.Add(New R_Color("paleturquoise1", Color.FromRgb(187, 255, 255)))
            m_AllColors.Add(New R_Color("paleturquoise2", Color.FromRgb(174, 238, 238)))
            m_AllColors.Add(New R_Color("paleturquoise3", Color.FromRgb(150, 205, 205)))
            m_AllColors.Add(New R_Color("paleturquoise4", Color.FromRgb(102, 139, 139)))
            m_AllColors.Add(New R_Color("palevioletred", Color.FromRgb(219, 112, 147)))
            m_AllColors.Add(New R_Color("palevioletred1", Color.FromRgb(255, 130, 171)))
            m_AllColors.Add(New R_Color("palevioletred2", Color.FromRgb(238, 121, 159)))
            m_AllColors.Add(New R_Color("palevioletred3", Color.FromRgb(205, 104, 137)))
            m_AllColors.Add(New R_Color("palevioletred4", Color.FromRgb(139, 71, 93)))
            m_AllColors.Add(New R_Color("papayawhip", Color.FromRgb(255, 239, 213)))
            m_AllColors.Add(New R_Color("peachpuff", Color.FromRgb(255, 218, 185)))
            m_AllColors.Add(New R_Color("peachpuff1", Color.FromRgb(255, 218, 185)))
            m_AllColors.Add(New R_Color("peachpuff2", Color.FromRgb(238, 203, 173)))
            m_AllColors.Add(New R_Color("peachpuff3", Color.FromRgb(205, 175, 149)))
            m_AllColors.Add(New R_Color("peachpuff4", Color.FromRgb(139, 119, 101)))
            ' peru is 205, 133, 63, the same as tan3 further down.
            m_AllColors.Add(New R_Color("peru", Color.FromRgb(205, 133, 63)))
            m_AllColors.Add(New R_Color("pink", Color.FromRgb(255, 192, 203)))
            m_AllColors.Add(New R_Color("pink1", Color.FromRgb(255, 181, 197)))
            m_AllColors.Add(New R_Color("pink2", Color.FromRgb(238, 169, 184)))
            m_AllColors.Add(New R_Color("pink3", Color.FromRgb(205, 145, 158)))
            m_AllColors.Add(New R_Color("pink4", Color.FromRgb(139, 99, 108)))
            m_AllColors.Add(New R_Color("plum", Color.FromRgb(221, 160, 221)))
            m_AllColors.Add(New R_Color("plum1", Color.FromRgb(255, 187, 255)))
            m_AllColors.Add(New R_Color("plum2", Color.FromRgb(238, 174, 238)))
            m_AllColors.Add(New R_Color("plum3", Color.FromRgb(205, 150, 205)))
            m_AllColors.Add(New R_Color("plum4", Color.FromRgb(139, 102, 139)))
            m_AllColors.Add(New R_Color("powderblue", Color.FromRgb(176, 224, 230)))
            ' purple is 160, 32, 240, a different value from the purple1 to purple4 steps, which
            ' start at 155, 48, 255.
            m_AllColors.Add(New R_Color("purple", Color.FromRgb(160, 32, 240)))
            m_AllColors.Add(New R_Color("purple1", Color.FromRgb(155, 48, 255)))
            m_AllColors.Add(New R_Color("purple2", Color.FromRgb(145, 44, 238)))
            m_AllColors.Add(New R_Color("purple3", Color.FromRgb(125, 38, 205)))
            m_AllColors.Add(New R_Color("purple4", Color.FromRgb(85, 26, 139)))
            ' red and red1 are 255, 0, 0, and red2 to red4 step the red channel down to 238, 205
            ' and 139.
            m_AllColors.Add(New R_Color("red", Color.FromRgb(255, 0, 0)))
            m_AllColors.Add(New R_Color("red1", Color.FromRgb(255, 0, 0)))
            m_AllColors.Add(New R_Color("red2", Color.FromRgb(238, 0, 0)))
            m_AllColors.Add(New R_Color("red3", Color.FromRgb(205, 0, 0)))
            m_AllColors.Add(New R_Color("red4", Color.FromRgb(139, 0, 0)))
            m_AllColors.Add(New R_Color("rosybrown", Color.FromRgb(188, 143, 143)))
            m_AllColors.Add(New R_Color("rosybrown1", Color.FromRgb(255, 193, 193)))
            m_AllColors.Add(New R_Color("rosybrown2", Color.FromRgb(238, 180, 180)))
            m_AllColors.Add(New R_Color("rosybrown3", Color.FromRgb(205, 155, 155)))
            m_AllColors.Add(New R_Color("rosybrown4", Color.FromRgb(139, 105, 105)))
            m_AllColors.Add(New R_Color("royalblue", Color.FromRgb(65, 105, 225)))
            m_AllColors.Add(New R_Color("royalblue1", Color.FromRgb(72, 118, 255)))
            m_AllColors.Add(New R_Color("royalblue2", Color.FromRgb(67, 110, 238)))
            m_AllColors.Add(New R_Color("royalblue3", Color.FromRgb(58, 95, 205)))
            m_AllColors.Add(New R_Color("royalblue4", Color.FromRgb(39, 64, 139)))
            ' saddlebrown is 139, 69, 19, the same as chocolate4 above.
            m_AllColors.Add(New R_Color("saddlebrown", Color.FromRgb(139, 69, 19)))
            m_AllColors.Add(New R_Color("salmon", Color.FromRgb(250, 128, 114)))
            m_AllColors.Add(New R_Color("salmon1", Color.FromRgb(255, 140, 105)))
            m_AllColors.Add(New R_Color("salmon2", Color.FromRgb(238, 130, 98)))
            m_AllColors.Add(New R_Color("salmon3", Color.FromRgb(205, 112, 84)))
            m_AllColors.Add(New R_Color("salmon4", Color.FromRgb(139, 76, 57)))
            m_AllColors.Add(New R_Color("sandybrown", Color.FromRgb(244, 164, 96)))
            m_AllColors.Add(New R_Color("seagreen", Color.FromRgb(46, 139, 87)))
            m_AllColors.Add(New R_Color("seagreen1", Color.FromRgb(84, 255, 159)))
            m_AllColors.Add(New R_Color("seagreen2", Color.FromRgb(78, 238, 148)))
            m_AllColors.Add(New R_Color("seagreen3", Color.FromRgb(67, 205, 128)))
            ' seagreen4 repeats seagreen's 46, 139, 87, while seagreen1 to seagreen3 are lighter.
            m_AllColors.Add(New R_Color("seagreen4", Color.FromRgb(46, 139, 87)))
            m_AllColors.Add(New R_Color("seashell", Color.FromRgb(255, 245, 238)))
            m_AllColors.Add(New R_Color("seashell1", Color.FromRgb(255, 245, 238)))
            m_AllColors.Add(New R_Color("seashell2", Color.FromRgb(238, 229, 222)))
            m_AllColors.Add(New R_Color("seashell3", Color.FromRgb(205, 197, 191)))
            m_AllColors.Add(New R_Color("seashell4", Color.FromRgb(139, 134, 130)))
            m_AllColors.Add(New R_Color("sienna", Color.FromRgb(160, 82, 45)))
            m_AllColors.Add(New R_Color("sienna1", Color.FromRgb(255, 130, 71)))
            m_AllColors.Add(New R_Color("sienna2", Color.FromRgb(238, 121, 66)))
            m_AllColors.Add(New R_Color("sienna3", Color.FromRgb(205, 104, 57)))
            m_AllColors.Add(New R_Color("sienna4", Color.FromRgb(139, 71, 38)))
            m_AllColors.Add(New R_Color("skyblue", Color.FromRgb(135, 206, 235)))
            m_AllColors.Add(New R_Color("skyblue1", Color.FromRgb(135, 206, 255)))
            m_AllColors.Add(New R_Color("skyblue2", Color.FromRgb(126, 192, 238)))
            m_AllColors.Add(New R_Color("skyblue3", Color.FromRgb(108, 166, 205)))
            m_AllColors.Add(New R_Color("skyblue4", Color.FromRgb(74, 112, 139)))
            m_AllColors.Add(New R_Color("slateblue", Color.FromRgb(106, 90, 205)))
            m_AllColors.Add(New R_Color("slateblue1", Color.FromRgb(131, 111, 255)))
            m_AllColors.Add(New R_Color("slateblue2", Color.FromRgb(122, 103, 238)))
            m_AllColors.Add(New R_Color("slateblue3", Color.FromRgb(105, 89, 205)))
            m_AllColors.Add(New R_Color("slateblue4", Color.FromRgb(71, 60, 139)))
            ' slategray and slategrey share 112, 128, 144, and the numbered slategray variants are
            ' far lighter.
            m_AllColors.Add(New R_Color("slategray", Color.FromRgb(112, 128, 144)))
            m_AllColors.Add(New R_Color("slategray1", Color.FromRgb(198, 226, 255)))
            m_AllColors.Add(New R_Color("slategray2", Color.FromRgb(185, 211, 238)))
            m_AllColors.Add(New R_Color("slategray3", Color.FromRgb(159, 182, 205)))
            m_AllColors.Add(New R_Color("slategray4", Color.FromRgb(108, 123, 139)))
            m_AllColors.Add(New R_Color("slategrey", Color.FromRgb(112, 128, 144)))
            m_AllColors.Add(New R_Color("snow", Color.FromRgb(255, 250, 250)))
            m_AllColors.Add(New R_Color("snow1", Color.FromRgb(255, 250, 250)))
            m_AllColors.Add(New R_Color("snow2", Color.FromRgb(238, 233, 233)))
            m_AllColors.Add(New R_Color("snow3", Color.FromRgb(205, 201, 201)))
            m_AllColors.Add(New R_Color("snow4", Color.FromRgb(139, 137, 137)))
            m_AllColors.Add(New R_Color("springgreen", Color.FromRgb(0, 255, 127)))
            m_AllColors.Add(New R_Color("springgreen1", Color.FromRgb(0, 255, 127)))
            m_AllColors.Add(New R_Color("springgreen2", Color.FromRgb(0, 238, 118)))
            m_AllColors.Add(New R_Color("springgreen3", Color.FromRgb(0, 205, 102)))
            m_AllColors.Add(New R_Color("springgreen4", Color.FromRgb(0, 139, 69)))
            m_AllColors.Add(New R_Color("steelblue", Color.FromRgb(70, 130, 180)))
            m_AllColors.Add(New R_Color("steelblue1", Color.FromRgb(99, 184, 255)))
            m_AllColors.Add(New R_Color("steelblue2", Color.FromRgb(92, 172, 238)))
            m_AllColors.Add(New R_Color("steelblue3", Color.FromRgb(79, 148, 205)))
            m_AllColors.Add(New R_Color("steelblue4", Color.FromRgb(54, 100, 139)))
            m_AllColors.Add(New R_Color("tan", Color.FromRgb(210, 180, 140)))
            m_AllColors.Add(New R_Color("tan1", Color.FromRgb(255, 165, 79)))
            m_AllColors.Add(New R_Color("tan2", Color.FromRgb(238, 154, 73)))
            ' tan3 is 205, 133, 63, identical to peru.
            m_AllColors.Add(New R_Color("tan3", Color.FromRgb(205, 133, 63)))
            m_AllColors.Add(New R_Color("tan4", Color.FromRgb(139, 90, 43)))
            m_AllColors.Add(New R_Color("thistle", Color.FromRgb(216, 191, 216)))
            m_AllColors.Add(New R_Color("thistle1", Color.FromRgb(255, 225, 255)))
            m_AllColors.Add(New R_Color("thistle2", Color.FromRgb(238, 210, 238)))
            m_AllColors.Add(New R_Color("thistle3", Color.FromRgb(205, 181, 205)))
            m_AllColors.Add(New R_Color("thistle4", Color.FromRgb(139, 123, 139)))
            m_AllColors.Add(New R_Color("tomato", Color.FromRgb(255, 99, 71)))
            m_AllColors.Add(New R_Color("tomato1", Color.FromRgb(255, 99, 71)))
            m_AllColors.Add(New R_Color("tomato2", Color.FromRgb(238, 92, 66)))
            m_AllColors.Add(New R_Color("tomato3", Color.FromRgb(205, 79, 57)))
            m_AllColors.Add(New R_Color("tomato4", Color.FromRgb(139, 54, 38)))
            m_AllColors.Add(New R_Color("turquoise", Color.FromRgb(64, 224, 208)))
            m_AllColors.Add(New R_Color("turquoise1", Color.FromRgb(0, 245, 255)))
            m_AllColors.Add(New R_Color("turquoise2", Color.FromRgb(0, 229, 238)))
            m_AllColors.Add(New R_Color("turquoise3", Color.FromRgb(0, 197, 205)))
            m_AllColors.Add(New R_Color("turquoise4", Color.FromRgb(0, 134, 139)))
            m_AllColors.Add(New R_Color("violet", Color.FromRgb(238, 130, 238)))
            m_AllColors.Add(New R_Color("violetred", Color.FromRgb(208, 32, 144)))
            m_AllColors.Add(New R_Color("violetred1", Color.FromRgb(255, 62, 150)))
            m_AllColors.Add(New R_Color("violetred2", Color.FromRgb(238, 58, 140)))
            m_AllColors.Add(New R_Color("violetred3", Color.FromRgb(205, 50, 120)))
            m_AllColors.Add(New R_Color("violetred4", Color.FromRgb(139, 34, 82)))
            m_AllColors.Add(New R_Color("wheat", Color.FromRgb(245, 222, 179)))
            m_AllColors.Add(New R_Color("wheat1", Color.FromRgb(255, 231, 186)))
            m_AllColors.Add(New R_Color("wheat2", Color.FromRgb(238, 216, 174)))
            m_AllColors.Add(New R_Color("wheat3", Color.FromRgb(205, 186, 150)))
            m_AllColors.Add(New R_Color("wheat4", Color.FromRgb(139, 126, 102)))
            m_AllColors.Add(New R_Color("whitesmoke", Color.FromRgb(245, 245, 245)))
            ' yellow and yellow1 are 255, 255, 0, and yellow2 to yellow4 step both red and green
            ' down to 238, 205 and 139.
            m_AllColors.Add(New R_Color("yellow", Color.FromRgb(255, 255, 0)))
            m_AllColors.Add(New R_Color("yellow1", Color.FromRgb(255, 255, 0)))
            m_AllColors.Add(New R_Color("yellow2", Color.FromRgb(238, 238, 0)))
            m_AllColors.Add(New R_Color("yellow3", Color.FromRgb(205, 205, 0)))
            m_AllColors.Add(New R_Color("yellow4", Color.FromRgb(139, 139, 0)))
            ' yellowgreen is 154, 205, 50, the same as olivedrab3. It is the last entry, so it is
            ' listed at the bottom.
            m_AllColors.Add(New R_Color("yellowgreen", Color.FromRgb(154, 205, 50)))

            ' ItemsSource is bound only after every Add, so the list receives the complete
            ' catalogue in one assignment.
            myList.ItemsSource = m_AllColors

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebinds myList to the catalogue entries whose names contain the filter text. It runs again
    ''' on every text change, so each keystroke rebuilds the subset from the full catalogue rather
    ''' than narrowing the previous result.
    ''' </summary>
    Private Sub txt_filter_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            ' Only two or more characters start filtering. Typing "r" still shows everything,
            ' while "re" narrows the list. Deleting back to one character or to none restores the
            ' full catalogue.
            If txt_filter.Text.Length > 1 Then
                ' A fresh list is built on each change, so m_AllColors keeps its full contents and
                ' order.
                Dim l As New List(Of R_Color)
                For i = 0 To m_AllColors.Count - 1
                    ' String.Contains is ordinal and case-sensitive, and every catalogue name is
                    ' lowercase, so "red" matches red, darkred, indianred, orangered and others,
                    ' while "Red" matches nothing and leaves an empty list. Matching can be
                    ' anywhere in the name, so "grey5" also picks up grey50 to grey59.
                    If m_AllColors(i).Name.ToString.Contains(txt_filter.Text) Then
                        ' The matching entries keep their catalogue order, because the scan goes
                        ' from index 0 upward.
                        l.Add(m_AllColors(i))
                    End If
                Next
                ' Rebinding to the subset replaces the list's items, so a selection made before
                ' the filter changed may no longer be present when the user next double-clicks.
                myList.ItemsSource = l
            Else
                ' Short or empty filter text rebinds the original catalogue object, so the full
                ' list returns in its original order.
                myList.ItemsSource = m_AllColors
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
