' Shows a searchable list of time-zone abbreviations with their names and lets the user pick one.
' On load, the fixed list is built into Items and bound to lst_Fonts. Typing in txt_filter rebinds
' the list to a filtered subset of Items, while Items itself stays whole. Closing with the apply
' button, or by double-clicking with a row selected, sets isApply to True; the other button closes
' with the flag unchanged. After that, getCode reads the current selection and returns its
' abbreviation wrapped in double quotes.
Imports System.Windows
Imports System.Windows.Controls

Public Class win_TimeZone
    ''' <summary>
    ''' Master list of every entry. The filter never changes it but builds new lists from it, so
    ''' each TzItem object is shared between Items and those filtered lists. Abbreviations are not
    ''' unique here: ACT, AST, BST, CST, GST, IST, MST, PST, SST and LHST appear on more than one
    ''' entry, and ACST, ACDT, AEST and AEDT each appear twice.
    ''' </summary>
    Public Items As New List(Of TzItem)
    ''' <summary>
    ''' Stays False unless the user closes with the apply button or double-clicks with a row
    ''' selected. Nothing resets it to False, so once set it stays True for this window instance.
    ''' </summary>
    Public isApply As Boolean = False

    ''' <summary>
    ''' Runs on each Loaded event. Clearing first means a repeated load rebuilds the list instead of
    ''' appending a second copy, and anything put into Items before loading is discarded. Entries
    ''' keep the order in which they are added, which is mostly alphabetical by abbreviation but not
    ''' wholly.
    ''' </summary>
    Private Sub win_TimeZone_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Items.Clear()
        ' Each entry pairs an abbreviation with its descriptive name. Bracketed markers such as
        ' [1] are part of the name text, and the filter matches them like any other characters.
        Items.Add(New TzItem("ACDT", "Australian Central Daylight Savings Time"))
        Items.Add(New TzItem("ACST", "Australian Central Standard Time"))
        Items.Add(New TzItem("ACT", "Acre Time"))
        Items.Add(New TzItem("ACT", "ASEAN Common Time"))
        Items.Add(New TzItem("ADT", "Atlantic Daylight Time"))
        Items.Add(New TzItem("AEDT", "Australian Eastern Daylight Savings Time"))
        Items.Add(New TzItem("AEST", "Australian Eastern Standard Time"))
        Items.Add(New TzItem("AFT", "Afghanistan Time"))
        Items.Add(New TzItem("AKDT", "Alaska Daylight Time"))
        Items.Add(New TzItem("AKST", "Alaska Standard Time"))
        Items.Add(New TzItem("AMST", "Amazon Summer Time (Brazil)[1]"))
        Items.Add(New TzItem("AMT", "Amazon Time (Brazil)[2]"))
        Items.Add(New TzItem("AMT", "Armenia Time"))
        Items.Add(New TzItem("ART", "Argentina Time"))
        Items.Add(New TzItem("AST", "Arabia Standard Time"))
        Items.Add(New TzItem("AST", "Atlantic Standard Time"))
        Items.Add(New TzItem("AWST", "Australian Western Standard Time"))
        Items.Add(New TzItem("AZOST", "Azores Summer Time"))
        Items.Add(New TzItem("AZOT", "Azores Standard Time"))
        Items.Add(New TzItem("AZT", "Azerbaijan Time"))
        Items.Add(New TzItem("BDT", "Brunei Time"))
        Items.Add(New TzItem("BIOT", "British Indian Ocean Time"))
        Items.Add(New TzItem("BIT", "Baker Island Time"))
        Items.Add(New TzItem("BOT", "Bolivia Time"))
        Items.Add(New TzItem("BRST", "Brasilia Summer Time"))
        Items.Add(New TzItem("BRT", "Brasilia Time"))
        Items.Add(New TzItem("BST", "Bangladesh Standard Time"))
        Items.Add(New TzItem("BST", "Bougainville Standard Time[3]"))
        Items.Add(New TzItem("BST", "British Summer Time (British Standard Time from Feb 1968 to Oct 1971)"))
        Items.Add(New TzItem("BTT", "Bhutan Time"))
        Items.Add(New TzItem("CAT", "Central Africa Time"))
        Items.Add(New TzItem("CCT", "Cocos Islands Time"))
        Items.Add(New TzItem("CDT", "Central Daylight Time (North America)"))
        Items.Add(New TzItem("CDT", "Cuba Daylight Time[4]"))
        Items.Add(New TzItem("CEST", "Central European Summer Time (Cf. HAEC)"))
        Items.Add(New TzItem("CET", "Central European Time"))
        Items.Add(New TzItem("CHADT", "Chatham Daylight Time"))
        Items.Add(New TzItem("CHAST", "Chatham Standard Time"))
        Items.Add(New TzItem("CHOT", "Choibalsan Standard Time"))
        Items.Add(New TzItem("CHOST", "Choibalsan Summer Time"))
        Items.Add(New TzItem("CHST", "Chamorro Standard Time"))
        Items.Add(New TzItem("CHUT", "Chuuk Time"))
        Items.Add(New TzItem("CIST", "Clipperton Island Standard Time"))
        Items.Add(New TzItem("CIT", "Central Indonesia Time"))
        Items.Add(New TzItem("CKT", "Cook Island Time"))
        Items.Add(New TzItem("CLST", "Chile Summer Time"))
        Items.Add(New TzItem("CLT", "Chile Standard Time"))
        Items.Add(New TzItem("COST", "Colombia Summer Time"))
        Items.Add(New TzItem("COT", "Colombia Time"))
        Items.Add(New TzItem("CST", "Central Standard Time (North America)"))
        Items.Add(New TzItem("CST", "China Standard Time"))
        ' This entry and the next repeat the ACST and ACDT abbreviations with different names, so
        ' filtering on either abbreviation shows two rows.
        Items.Add(New TzItem("ACST", "Central Standard Time (Australia)"))
        Items.Add(New TzItem("ACDT", "Central Summer Time (Australia)"))
        Items.Add(New TzItem("CST", "Cuba Standard Time"))
        Items.Add(New TzItem("CT", "China Time"))
        Items.Add(New TzItem("CVT", "Cape Verde Time"))
        Items.Add(New TzItem("CWST", "Central Western Standard Time (Australia) unofficial"))
        Items.Add(New TzItem("CXT", "Christmas Island Time"))
        Items.Add(New TzItem("DAVT", "Davis Time"))
        Items.Add(New TzItem("DDUT", "Dumont d'Urville Time"))
        Items.Add(New TzItem("DFT", "AIX specific equivalent of Central European Time[5]"))
        Items.Add(New TzItem("EASST", "Easter Island Summer Time"))
        Items.Add(New TzItem("EAST", "Easter Island Standard Time"))
        Items.Add(New TzItem("EAT", "East Africa Time"))
        Items.Add(New TzItem("ECT", "Eastern Caribbean Time (does not recognise DST)"))
        Items.Add(New TzItem("ECT", "Ecuador Time"))
        Items.Add(New TzItem("EDT", "Eastern Daylight Time (North America)"))
        Items.Add(New TzItem("AEDT", "Eastern Summer Time (Australia)"))
        Items.Add(New TzItem("EEST", "Eastern European Summer Time"))
        Items.Add(New TzItem("EET", "Eastern European Time"))
        Items.Add(New TzItem("EGST", "Eastern Greenland Summer Time"))
        Items.Add(New TzItem("EGT", "Eastern Greenland Time"))
        Items.Add(New TzItem("EIT", "Eastern Indonesian Time"))
        Items.Add(New TzItem("EST", "Eastern Standard Time (North America)"))
        Items.Add(New TzItem("AEST", "Eastern Standard Time (Australia)"))
        Items.Add(New TzItem("FET", "Further-eastern European Time"))
        Items.Add(New TzItem("FJT", "Fiji Time"))
        Items.Add(New TzItem("FKST", "Falkland Islands Summer Time"))
        Items.Add(New TzItem("FKT", "alkland Islands Time"))
        Items.Add(New TzItem("FNT", "Fernando de Noronha Time"))
        Items.Add(New TzItem("GALT", "Galapagos Time"))
        Items.Add(New TzItem("GAMT", "Gambier Islands"))
        Items.Add(New TzItem("GET", "Georgia Standard Time"))
        Items.Add(New TzItem("GFT", "French Guiana Time"))
        Items.Add(New TzItem("GILT", "Gilbert Island Time"))
        Items.Add(New TzItem("GIT", "Gambier Island Time"))
        Items.Add(New TzItem("GMT", "Greenwich Mean Time"))
        Items.Add(New TzItem("GST", "South Georgia and the South Sandwich Islands"))
        Items.Add(New TzItem("GST", "Gulf Standard Time"))
        Items.Add(New TzItem("GYT", "Guyana Time"))
        Items.Add(New TzItem("HADT", "Hawaii-Aleutian Daylight Time"))
        Items.Add(New TzItem("HAEC", "Heure Avancée d'Europe Centrale francised name for CEST"))
        Items.Add(New TzItem("HAST", "Hawaii-Aleutian Standard Time"))
        Items.Add(New TzItem("HKT", "Hong Kong Time"))
        Items.Add(New TzItem("HMT", "Heard and McDonald Islands Time"))
        Items.Add(New TzItem("HOVST", "Khovd Summer Time"))
        Items.Add(New TzItem("HOVT", "Khovd Standard Time"))
        Items.Add(New TzItem("ICT", "Indochina Time"))
        Items.Add(New TzItem("IDT", "Israel Daylight Time"))
        Items.Add(New TzItem("IOT", "Indian Ocean Time"))
        Items.Add(New TzItem("IRDT", "Iran Daylight Time"))
        Items.Add(New TzItem("IRKT", "Irkutsk Time"))
        Items.Add(New TzItem("IRST", "Iran Standard Time"))
        Items.Add(New TzItem("IST", "Indian Standard Time"))
        Items.Add(New TzItem("IST", "Irish Standard Time[6] UTC +1"))
        Items.Add(New TzItem("IST", "Israel Standard Time UTC +2"))
        Items.Add(New TzItem("JST", "Japan Standard Time"))
        Items.Add(New TzItem("KGT", "Kyrgyzstan time"))
        Items.Add(New TzItem("KOST", "Kosrae Time"))
        Items.Add(New TzItem("KRAT", "Krasnoyarsk Time"))
        Items.Add(New TzItem("KST", "Korea Standard Time"))
        Items.Add(New TzItem("LHST", "Lord Howe Standard Time"))
        Items.Add(New TzItem("LHST", "Lord Howe Summer Time"))
        Items.Add(New TzItem("LINT", "Line Islands Time"))
        Items.Add(New TzItem("MAGT", "Magadan Time"))
        Items.Add(New TzItem("MART", "Marquesas Islands Time"))
        Items.Add(New TzItem("MAWT", "Mawson Station Time"))
        Items.Add(New TzItem("MDT", "Mountain Daylight Time (North America)"))
        Items.Add(New TzItem("MET", "Middle European Time Same zone as CET"))
        Items.Add(New TzItem("MEST", "Middle European Summer Time Same zone as CEST"))
        Items.Add(New TzItem("MHT", "Marshall Islands"))
        Items.Add(New TzItem("MIST", "Macquarie Island Station Time"))
        Items.Add(New TzItem("MIT", "Marquesas Islands Time"))
        Items.Add(New TzItem("MMT", "Myanmar Standard Time"))
        Items.Add(New TzItem("MSK", "Moscow Time"))
        Items.Add(New TzItem("MST", "Malaysia Standard Time"))
        Items.Add(New TzItem("MST", "Mountain Standard Time (North America)"))
        Items.Add(New TzItem("MUT", "Mauritius Time"))
        Items.Add(New TzItem("MVT", "Maldives Time"))
        Items.Add(New TzItem("MYT", "Malaysia Time"))
        Items.Add(New TzItem("NCT", "New Caledonia Time"))
        Items.Add(New TzItem("NDT", "Newfoundland Daylight Time"))
        Items.Add(New TzItem("NFT", "Norfolk Time"))
        Items.Add(New TzItem("NPT", "Nepal Time"))
        Items.Add(New TzItem("NST", "Newfoundland Standard Time"))
        Items.Add(New TzItem("NT", "Newfoundland Time"))
        Items.Add(New TzItem("NUT", "Niue Time"))
        Items.Add(New TzItem("NZDT", "New Zealand Daylight Time"))
        Items.Add(New TzItem("NZST", "New Zealand Standard Time"))
        Items.Add(New TzItem("OMST", "Omsk Time"))
        Items.Add(New TzItem("ORAT", "Oral Time"))
        Items.Add(New TzItem("PDT", "Pacific Daylight Time (North America)"))
        Items.Add(New TzItem("PET", "Peru Time"))
        Items.Add(New TzItem("PETT", "Kamchatka Time"))
        Items.Add(New TzItem("PGT", "Papua New Guinea Time"))
        Items.Add(New TzItem("PHOT", "Phoenix Island Time"))
        Items.Add(New TzItem("PHT", "Philippine Time"))
        Items.Add(New TzItem("PKT", "Pakistan Standard Time"))
        Items.Add(New TzItem("PMDT", "Saint Pierre and Miquelon Daylight time"))
        Items.Add(New TzItem("PMST", "Saint Pierre and Miquelon Standard Time"))
        Items.Add(New TzItem("PONT", "Pohnpei Standard Time"))
        Items.Add(New TzItem("PST", "Pacific Standard Time (North America)"))
        Items.Add(New TzItem("PST", "Philippine Standard Time"))
        Items.Add(New TzItem("PYST", "Paraguay Summer Time (South America)[7]"))
        Items.Add(New TzItem("PYT", "Paraguay Time (South America)[8]"))
        Items.Add(New TzItem("RET", "Réunion Time"))
        Items.Add(New TzItem("ROTT", "Rothera Research Station Time"))
        Items.Add(New TzItem("SAKT", "Sakhalin Island time"))
        Items.Add(New TzItem("SAMT", "Samara Time"))
        Items.Add(New TzItem("SAST", "South African Standard Time"))
        Items.Add(New TzItem("SBT", "Solomon Islands Time"))
        Items.Add(New TzItem("SCT", "Seychelles Time"))
        Items.Add(New TzItem("SGT", "Singapore Time"))
        Items.Add(New TzItem("SLST", "Sri Lanka Standard Time"))
        Items.Add(New TzItem("SRET", "Srednekolymsk Time"))
        Items.Add(New TzItem("SRT", "Suriname Time"))
        Items.Add(New TzItem("SST", "Samoa Standard Time"))
        Items.Add(New TzItem("SST", "Singapore Standard Time"))
        Items.Add(New TzItem("SYOT", "Showa Station Time"))
        Items.Add(New TzItem("TAHT", "Tahiti Time"))
        Items.Add(New TzItem("THA", "Thailand Standard Time"))
        Items.Add(New TzItem("TFT", "Indian/Kerguelen"))
        Items.Add(New TzItem("TJT", "Tajikistan "))
        Items.Add(New TzItem("TKT", "Tokelau Time"))
        Items.Add(New TzItem("TLT", "Timor Leste Time"))
        Items.Add(New TzItem("TMT", "Turkmenistan Time"))
        Items.Add(New TzItem("TRT", "Turkey Time"))
        Items.Add(New TzItem("TOT", "Tonga Time"))
        Items.Add(New TzItem("TVT", "Tuvalu Time"))
        Items.Add(New TzItem("ULAST", "Ulaanbaatar Summer Time"))
        Items.Add(New TzItem("ULAT", "Ulaanbaatar Standard Time"))
        Items.Add(New TzItem("USZ1", "Kaliningrad Time"))
        Items.Add(New TzItem("UTC", "Coordinated Universal Time"))
        Items.Add(New TzItem("UYST", "Uruguay Summer Time"))
        Items.Add(New TzItem("UYT", "Uruguay Standard Time"))
        Items.Add(New TzItem("UZT", "Uzbekistan Time"))
        Items.Add(New TzItem("VET", "Venezuelan Standard Time"))
        Items.Add(New TzItem("VLAT", "Vladivostok Time"))
        Items.Add(New TzItem("VOLT", "Volgograd Time"))
        Items.Add(New TzItem("VOST", "Vostok Station Time"))
        Items.Add(New TzItem("VUT", "Vanuatu Time"))
        Items.Add(New TzItem("WAKT", "Wake Island Time"))
        Items.Add(New TzItem("WAST", "West Africa Summer Time"))
        Items.Add(New TzItem("WAT", "West Africa Time"))
        Items.Add(New TzItem("WEST", "Western European Summer Time"))
        Items.Add(New TzItem("WET", "Western European Time"))
        Items.Add(New TzItem("WIT", "Western Indonesian Time"))
        Items.Add(New TzItem("WST", "Western Standard Time"))
        Items.Add(New TzItem("YAKT", "Yakutsk Time"))
        Items.Add(New TzItem("YEKT", "Yekaterinburg Time"))

        ' Binds the complete list. The filter handler later swaps ItemsSource between this list
        ' and filtered copies, so lst_Fonts may show either.
        lst_Fonts.ItemsSource = Items
    End Sub

    ''' <summary>
    ''' Returns the selected abbreviation in double quotes (Chr(34)): selecting the Greenwich Mean
    ''' Time row gives "GMT" with its quotes, five characters in all. With no selection it returns
    ''' the quoted text NULL instead. The selection comes from whatever list is bound at the time,
    ''' so after filtering it is an item of the filtered list, which is still the same object held
    ''' in Items.
    ''' </summary>
    Public Function getCode() As String
        Try
            Dim _Abbr As String = "NULL"

            ' SelectedIndex is -1 when nothing is selected, which includes a filter that left the
            ' list empty.
            If lst_Fonts.SelectedIndex > -1 Then
                _Abbr = CType(lst_Fonts.SelectedItem, TzItem).Abbr
            End If

            Return Chr(34) + _Abbr + Chr(34)
        Catch ex As Exception
        End Try

        ' Reached only after a caught exception, since every path through the Try block returns.
        Return Nothing
    End Function

    ''' <summary>
    ''' Closes without touching isApply, so the flag keeps its current value, which is False unless
    ''' it was set earlier.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        ' The flag is set before Close so that it is already True while the window closes and
        ' afterwards.
        isApply = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Double-click acts as apply only when a row is selected. A double-click with nothing
    ''' selected, for example on a list filtered down to nothing, leaves the window open and isApply
    ''' unchanged.
    ''' </summary>
    Private Sub lst_Fonts_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            If lst_Fonts.SelectedIndex > -1 Then
                isApply = True
                Me.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Holds one abbreviation and its descriptive name. Both values are exposed as properties,
    ''' which WPF binding can resolve; getCode reads Abbr and the filter reads both.
    ''' </summary>
    Public Class TzItem
        Private m_abbr As String
        Private m_name As String

        Public Property Abbr As String
            Get
                Return m_abbr
            End Get
            Set(value As String)
                m_abbr = value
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

        ''' <summary>
        ''' The parameters share the property names, so the constructor assigns the backing fields
        ''' directly rather than going through the setters.
        ''' </summary>
        Sub New(ByVal Abbr As String, ByVal Name As String)
            m_abbr = Abbr
            m_name = Name
        End Sub


    End Class

    ''' <summary>
    ''' Rebuilds the shown list on every text change. An empty box rebinds the full Items list.
    ''' Otherwise each entry is kept when its abbreviation or its name contains the typed text, with
    ''' both sides lower-cased first. Typing "ist", for example, keeps IST, CIST and MIST by
    ''' abbreviation and Pakistan Standard Time by name.
    ''' </summary>
    Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            If txt_filter.Text = "" Then
                lst_Fonts.ItemsSource = Items
            Else
                Dim _nitms As New List(Of TzItem)
                ' Scans Items from first to last, so the filtered list keeps the original order,
                ' and every entry with a matching duplicate abbreviation survives.
                For i = 0 To Items.Count - 1
                    ' Or evaluates both sides, unlike OrElse, so both strings are lowered on every
                    ' pass; the kept entries are the same either way.
                    If Items(i).Abbr.ToLower.Contains(txt_filter.Text.ToLower) Or Items(i).Name.ToLower.Contains(txt_filter.Text.ToLower) Then
                        _nitms.Add(Items(i))
                    End If
                Next
                ' A fresh list is bound each time. If an exception is caught before this point,
                ' the previously bound list stays in place and the error is silently ignored.
                lst_Fonts.ItemsSource = _nitms
            End If
        Catch ex As Exception

        End Try


    End Sub


End Class
