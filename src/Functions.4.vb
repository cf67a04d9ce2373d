' Gathers three unrelated helpers in the shared Functions module. DeepClone copies an object graph
' by round-tripping it through binary serialization in memory. PredefinedColorPalette turns a
' palette name into a c(...) expression string that lists twenty quoted hex colors.
' ActualizeRibbons sets which ribbon tabs of the main window are shown from the plot definition's
' current plot and data set. The three share no state and need no call order, though
' ActualizeRibbons only reflects the plot definition at the moment it runs.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Windows
Imports System.IO
Imports System.Windows.Forms
Imports unvell.ReoGrid.IO
Imports WpfExtensions.SimpleMessageBox
Imports System.Net.Mail
Imports System.Management
Imports GMap.NET

Partial Module Functions
    ''' <summary>
    ''' Copies the whole graph reachable from obj, not just the top object, because BinaryFormatter
    ''' writes every referenced object into the stream and rebuilds new instances when reading.
    ''' Every type in that graph must be marked serializable, or Serialize throws.
    ''' </summary>
    Function DeepClone(Of T)(ByVal obj As T) As T
        ' If serializing or reading back throws, the exception is passed on to the caller and
        ' no copy is returned.
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Dim ms As New System.IO.MemoryStream()
        ' The stream is left positioned at its end after this call, with the serialized bytes
        ' behind it.
        bf.Serialize(ms, obj)

        ' Rewinds to the start so Deserialize reads the bytes just written. Without this, it would
        ' start at the end of the stream, find no data and throw.
        ms.Position = 0
        ' Deserialize returns Object, so the result is cast back to T. This succeeds because the
        ' rebuilt object has the same runtime type as obj.
        Return CType(bf.Deserialize(ms), T)
    End Function

    ''' <summary>
    ''' Maps a palette name to the text of a c(...) expression, ready to be placed into a larger
    ''' command string. Each named case builds one fixed string, ordered from the low end of the
    ''' scale to the high end.
    ''' </summary>
    Function PredefinedColorPalette(Pal As String) As String
        Try
            ' Starts empty, so a name that matches none of the cases below comes back unchanged
            ' from this initial value.
            Dim ActualColorString As String = ""
            ' Only exact matches for the listed names are handled. There is no Case Else, so any
            ' other value falls through to the Return.
            Select Case Pal
                Case "cool"
                    ActualColorString = "c(""#00FFFF"", ""#0DF2FF"", " &
                                         """#19E6FF"", ""#26D9FF"", ""#33CCFF"", ""#3FBFFF""" &
                                         ", ""#4CB3FF"", ""#59A6FF"", ""#6699FF"", ""#738CFF""" &
                                         ", ""#7F7FFF"", ""#8C73FF"", ""#9966FF"", ""#A659FF""" &
                                         ", ""#B24DFF"", ""#BF3FFF"", ""#CC33FF"", ""#D926FF""" &
                                         ", ""#E619FF"", ""#F20DFF"")"
                Case "copper"
                    ActualColorString = "c(""#000000"",""#100906"", ""#1F130D"", ""#301E13"", " &
                                         """#40281A"", ""#50321F"", ""#603C26"",""#70462D""" &
                                         ", ""#805033"", ""#905A3A"", ""#A06440"", ""#B06E46"", " &
                                         """#C0784D"",""#D08253"", ""#E08C5A"", ""#F09660""" &
                                         ", ""#FFA066"", ""#FFAA6D"", ""#FFB473"",""#FFBE7A"")"
                ' Colors repeat in runs of three, for example #00F0FF three times and then #23FFFF
                ' three times. Spread across a scale, this gives wide flat bands instead of a
                ' smooth ramp.
                Case "gebco"
                    ActualColorString = "c(""#00F0FF"", ""#00F0FF"", ""#00F0FF"", ""#23FFFF""," &
                                        """#23FFFF"", ""#23FFFF"", ""#5AFFFF"", ""#5AFFFF"", " &
                                        """#5AFFFF"", ""#8CFFE6"",""#8CFFE6"", ""#8CFFE6"", " &
                                        """#A5FFD7"", ""#A5FFD7"", ""#A5FFD7"", ""#C3FFD7""," &
                                        """#C3FFD7"", ""#C3FFD7"", ""#D2FFD7"", ""#E6FFF0"")"
                ' The first ten entries are blues and violets and the last ten are greens, browns
                ' and greys up to white. The switch at entry eleven (#336600) splits the scale
                ' into two halves.
                Case "globe"
                    ActualColorString = "c(""#9900FF"",""#9900FF"", ""#7722FF"", ""#5544FF"", " &
                                        """#3366FF"", ""#1188FF"", ""#1BA4FF"",""#51BAFF"", " &
                                        """#86D0FF"", ""#BCE6FF"", ""#336600"", ""#F3CA89"", " &
                                        """#D9A627"",""#A49019"", ""#9F7B0D"", ""#996600"", " &
                                        """#B27676"", ""#C2B0B0"", ""#E5E5E5"",""#FFFFFF"")"
                Case "gray"
                    ActualColorString = "c(""#000000"", ""#0D0D0D"", ""#191919"", ""#262626"", " &
                                        """#333333"", ""#3F3F3F"", ""#4C4C4C"", ""#595959"", " &
                                        """#666666"", ""#737373"", ""#7F7F7F"", ""#8C8C8C"", " &
                                        """#999999"", ""#A6A6A6"", ""#B2B2B2"", ""#BFBFBF"", " &
                                        """#CCCCCC"", ""#D9D9D9"", ""#E6E6E6"", ""#F2F2F2"")"
                Case "haxby"
                    ActualColorString = "c(""#090079"", ""#280096"", ""#0009C8"", ""#0019D4"", " &
                                        """#1A66F0"", ""#19AFFF"", ""#32BEFF"", ""#61E1F0"", " &
                                        """#6AECE1"", ""#8AECAE"", ""#CDFFA2"", ""#DFF68D"", " &
                                        """#F8D768"", ""#FFBD57"", ""#F4754B"", ""#FF5A5A"", " &
                                        """#FF7C7C"", ""#F6B3AE"", ""#FFC4C4"", ""#FFECEC"")"
                Case "hot"
                    ActualColorString = "c(""#000000"", ""#220000"", ""#440000"", ""#660000"", " &
                                        """#880000"", ""#AA0000"", ""#CC0000"", ""#EE0000"", " &
                                        """#FF1100"", ""#FF3300"", ""#FF5500"", ""#FF7700"", " &
                                        """#FF9900"", ""#FFBB00"", ""#FFDD00"", ""#FFFF00"", " &
                                        """#FFFF33"", ""#FFFF66"", ""#FFFF99"", ""#FFFFCC"")"
                Case "jet"
                    ActualColorString = "c(""#00007F"", ""#0000B2"", ""#0000E5"", ""#0019FF"", " &
                                        """#004DFF"", ""#007FFF"", ""#00B2FF"", ""#00E5FF"", " &
                                        """#FFFFF2"", ""#FFFFD9"", ""#FFFFBF"", ""#FFFFA5"", " &
                                        """#FFFF8C"", ""#FFE500"", ""#FFB300"", ""#FF7F00"", " &
                                        """#FF4C00"", ""#FF1900"", ""#E50000"", ""#B20000"")"
                Case "no_green"
                    ActualColorString = "c(""#1F60FF"", ""#1F60FF"", ""#1F9FFF"", ""#1FBFFF"", " &
                                        """#00CFFF"", ""#2AFFFF"", ""#2AFFFF"", ""#55FFFF"", " &
                                        """#7FFFFF"", ""#AAFFFF"", ""#FFFF54"", ""#FFFF54"", " &
                                        """#FFF000"", ""#FFBF00"", ""#FFA800"", ""#FF8A00"", " &
                                        """#FF8A00"", ""#FF7000"", ""#FF4D00"", ""#FF0000"")"
                Case "ocean"
                    ActualColorString = "c(""#000000"", ""#000209"", ""#000413"", ""#00061E"", " &
                                        """#000728"", ""#000932"", ""#002650"", ""#00426E"", " &
                                        """#005E8C"", ""#007AAA"", ""#0096C8"", ""#22A9C2"", " &
                                        """#45BCBB"", ""#67CFB5"", ""#8AE2AE"", ""#ACF6A8"", " &
                                        """#BCF8B9"", ""#CBF9CA"", ""#DBFBDC"", ""#EBFDED"")"
                ' A two-sided scale: blue at the first entry fades to pure white at the eleventh
                ' (#FFFFFF), then deepens to red, ending at #FF1A1A. The middle of the value range
                ' therefore maps to white.
                Case "polar"
                    ActualColorString = "c(""#0000FF"", ""#1919FF"", ""#3333FF"", ""#4C4CFF"", " &
                                        """#6666FF"", ""#7F7FFF"", ""#9999FF"", ""#B2B2FF"", " &
                                        """#CCCCFF"", ""#E6E6FF"", ""#FFFFFF"", ""#FFE5E5"", " &
                                        """#FFCCCC"", ""#FFB2B2"", ""#FF9999"", ""#FF7F7F"", " &
                                        """#FF6666"", ""#FF4C4C"", ""#FF3333"", ""#FF1A1A"")"
                Case "rainbow"
                    ActualColorString = "c(""#FF00FF"", ""#BF00FF"", ""#7F00FF"", ""#3F00FF"", " &
                                        """#0000FF"", ""#003FFF"", ""#007FFF"", ""#00BFFF"", " &
                                        """#00FFFF"", ""#00FFBF"", ""#00FF7F"", ""#00FF3F"", " &
                                        """#00FF00"", ""#3FFF00"", ""#7FFF00"", ""#BFFF00"", " &
                                        """#FFFF00"", ""#FFBF00"", ""#FF7F00"", ""#FF3F00"")"
                ' Built like polar, with white as the eleventh entry. The first half fades out of
                ' red and the second half ramps toward green.
                Case "red2green"
                    ActualColorString = "c(""#FF0000"", ""#FF1919"", ""#FF3333"", ""#FF4C4C"", " &
                                       """#FF6666"", ""#FF7F7F"", ""#FF9999"", ""#FFB2B2"", " &
                                       """#FFCCCC"", ""#FFE6E6"", ""#FFFFFF"", ""#E5FFE5"", " &
                                       """#CCFFCC"", ""#B2FFB2"", ""#99FF99"", ""#7FFF7F"", " &
                                       """#66FF66"", ""#4CFF4C"", ""#33FF33"", ""#1AFF1A"")"
                Case "relief"
                    ActualColorString = "c(""#000000"", ""#000413"", ""#000728"", ""#002650"", " &
                                        """#005E8C"", ""#0096C8"", ""#45BCBB"", ""#8AE2AE"", " &
                                        """#BCF8B9"", ""#DBFBDC"", ""#467832"", ""#887438"", " &
                                        """#B19D48"", ""#DBC758"", ""#FAE769"", ""#FAEB7E"", " &
                                        """#FCED93"", ""#FCF1A7"", ""#FCF6C1"", ""#FDFAE0"")"
                Case "sealand"
                    ActualColorString = "c(""#8C66FF"", ""#6A66FF"", ""#6684FF"", ""#66A7FF"", " &
                                        """#66CAFF"", ""#66ECFF"", ""#66FFF0"", ""#66FFCE"", " &
                                        """#66FFAB"", ""#66FF88"", ""#66FF66"", ""#88FF66"", " &
                                        """#ABFF66"", ""#CEFF66"", ""#FFEEA6"", ""#FFD3A6"", " &
                                        """#FFB8A6"", ""#FFAAB0"", ""#FFB5CB"", ""#FFC0E1"")"
                Case "seis"
                    ActualColorString = "c(""#AA0000"", ""#D00000"", ""#F70000"", ""#FF1D00"", " &
                                        """#FF4400"", ""#FF6A00"", ""#FF9000"", ""#FFB700"", " &
                                        """#FFDD00"", ""#FFFF00"", ""#FFFF00"", ""#FFFF00"", " &
                                        """#BDFF0C"", ""#73FF1A"", ""#3FFA36"", ""#16F45A"", " &
                                        """#00D08B"", ""#0087CD"", ""#0048FA"", ""#0024E3"")"
                ' The two ends are light blue (#7F7FFF) and light red (#E66666), and the eleventh
                ' entry is black (#000000). This is the reverse of polar, darkening toward the
                ' middle rather than lightening.
                Case "split"
                    ActualColorString = "c(""#7F7FFF"", ""#6666E6"", ""#4D4DCC"", ""#3333B3"", " &
                                        """#1A1A99"", ""#00007F"", ""#000066"", ""#00004D"", " &
                                        """#000033"", ""#00001A"", ""#000000"", ""#1A0000"", " &
                                        """#330000"", ""#4D0000"", ""#660000"", ""#7F0000"", " &
                                        """#991A1A"", ""#B33333"", ""#CC4D4D"", ""#E66666"")"
                Case "topo"
                    ActualColorString = "c(""#C977D9"", ""#A18AE6"", ""#8AA2E6"", ""#8BD1E7"", " &
                                        """#8AF3CF"", ""#85F38E"", ""#BDF385"", ""#EDE485"", " &
                                        """#F0B086"", ""#DE9F8B"", ""#74A3B3"", ""#99CC70"", " &
                                        """#DCD68E"", ""#EDDFAD"", ""#F7E8CA"", ""#FFF9F3"", " &
                                        """#FFF9F6"", ""#FFFBF9"", ""#FFFCFA"", ""#FFFEFD"")"
                Case "wysiwyg"
                    ActualColorString = "c(""#3F003F"", ""#3F003F"", ""#3F00BF"", ""#003FFF"", " &
                                        """#00A0FF"", ""#3FBFFF"", ""#3FBFFF"", ""#40E0FF"", " &
                                        """#3FFFBF"", ""#3FFF3F"", ""#7FFF3F"", ""#BFFF3F"", " &
                                        """#BFFF3F"", ""#FFE040"", ""#FFE040"", ""#FF6040"", " &
                                        """#FF1F40"", ""#FF60C0"", ""#FFA0FF"", ""#FFA0FF"")"

            End Select
            ' Reached for both matched and unmatched names. If an exception were caught instead,
            ' the function would end without a Return and give back Nothing.
            Return ActualColorString
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Shows only the ribbon tabs that fit the current state, with three cases. If a plot exists,
    ''' the plot tabs (Layers, Other, Scales) are shown and Data is hidden. If there is only a data
    ''' set, Data alone is shown. Otherwise all four are collapsed. Collapsed removes a tab from
    ''' layout, unlike Hidden, which keeps its space.
    ''' </summary>
    Public Sub ActualizeRibbons()
        Try
            ' CType throws if the application's main window is not of type MainWindow. If there is
            ' no main window, the next line throws on a null reference. Either way the Catch below
            ' swallows the exception and no tab is changed.
            Dim MainWindow As MainWindow = CType(My.Application.MainWindow, MainWindow)
            With MainWindow.myPlotDefinition
                ' The plot check comes first, so when both a plot and a data set are set, the plot
                ' layout wins and the Data tab stays hidden.
                If Not IsNothing(.CurrentPlot) Then
                    MainWindow.rbTab_Data.Visibility = Visibility.Collapsed
                    MainWindow.rbTab_Layers.Visibility = Visibility.Visible
                    MainWindow.rbTab_Other.Visibility = Visibility.Visible
                    MainWindow.rbTab_Scales.Visibility = Visibility.Visible
                ElseIf Not IsNothing(.currentDataSet) Then
                    ' Reached only when there is a data set but no current plot.
                    MainWindow.rbTab_Data.Visibility = Visibility.Visible
                    MainWindow.rbTab_Layers.Visibility = Visibility.Collapsed
                    MainWindow.rbTab_Other.Visibility = Visibility.Collapsed
                    MainWindow.rbTab_Scales.Visibility = Visibility.Collapsed
                Else
                    ' Neither a plot nor a data set is present, so no tab among these four is
                    ' offered.
                    MainWindow.rbTab_Data.Visibility = Visibility.Collapsed
                    MainWindow.rbTab_Layers.Visibility = Visibility.Collapsed
                    MainWindow.rbTab_Other.Visibility = Visibility.Collapsed
                    MainWindow.rbTab_Scales.Visibility = Visibility.Collapsed
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

End Module
