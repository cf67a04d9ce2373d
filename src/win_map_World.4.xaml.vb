' Code-behind for a map dataset window. Five Load routines fill the shared list itm with one map's
' region names and bind it to lst_Regions. The filter box narrows that list, and a double-click or
' Enter copies the selected names into txt_selectedRegions as a quoted, comma-separated string.
' The OK handler, in "New" mode, checks the name, registers a DataSet2 with one maps object, turns
' that string into an R vector literal and runs it; otherwise it only sets isApply. Every handler
' except Button_Click swallows its exceptions, so a failure leaves the window open with no
' message.
Imports Norvetix.DataProcClass
Imports unvell.ReoGrid
Imports System.Windows
Imports System.Windows.Input
Imports WPFExtensions
Imports System.Windows.Controls.Primitives

Partial Public Class win_Map_World
    Inherits System.Windows.Window

#Region "Load data"

    ''' <summary>
    ''' Entries are "state" or "state:part", so a state made of several pieces (Massachusetts,
    ''' Michigan, New York, North Carolina, Virginia) gets one row per piece. Whatever rows the user
    ''' picks are copied verbatim into the R vector built in Button_Click_1, so editing a string
    ''' here changes what is sent to R.
    ''' </summary>
    Public Sub LoadState()

        ' Clearing first makes a second Load call replace the previous map's names instead of
        ' appending to them; itm is also the list the filter searches.
        itm.Clear()


        itm.Add("alabama")
        itm.Add("arizona")
        itm.Add("arkansas")
        itm.Add("california")
        itm.Add("colorado")
        itm.Add("connecticut")
        itm.Add("delaware")
        itm.Add("district of columbia")
        itm.Add("florida")
        itm.Add("georgia")
        itm.Add("idaho")
        itm.Add("illinois")
        itm.Add("indiana")
        itm.Add("iowa")
        itm.Add("kansas")
        itm.Add("kentucky")
        itm.Add("louisiana")
        itm.Add("maine")
        itm.Add("maryland")
        itm.Add("massachusetts:martha's vineyard")
        itm.Add("massachusetts:main")
        itm.Add("massachusetts:nantucket")
        itm.Add("michigan:north")
        itm.Add("michigan:south")
        itm.Add("minnesota")
        itm.Add("mississippi")
        itm.Add("missouri")
        itm.Add("montana")
        itm.Add("nebraska")
        itm.Add("nevada")
        itm.Add("new hampshire")
        itm.Add("new jersey")
        itm.Add("new mexico")
        itm.Add("new york:manhattan")
        itm.Add("new york:main")
        itm.Add("new york:staten island")
        itm.Add("new york:long island")
        itm.Add("north carolina:knotts")
        itm.Add("north carolina:main")
        itm.Add("north carolina:spit")
        itm.Add("north dakota")
        itm.Add("ohio")
        itm.Add("oklahoma")
        itm.Add("oregon")
        itm.Add("pennsylvania")
        itm.Add("rhode island")
        itm.Add("south carolina")
        itm.Add("south dakota")
        itm.Add("tennessee")
        itm.Add("texas")
        itm.Add("utah")
        itm.Add("vermont")
        itm.Add("virginia:chesapeake")
        itm.Add("virginia:chincoteague")
        itm.Add("virginia:main")
        itm.Add("washington:san juan island")

        ' Binding itm itself, not a copy, lets txt_Filter_TextChanged restore the full list just
        ' by reassigning this same reference.
        lst_Regions.ItemsSource = itm


    End Sub

    ''' <summary>
    ''' Unlike LoadState, these are bare part names ("main" and island names) with no state prefix.
    ''' </summary>
    Public Sub LoadUSA()
        itm.Clear()

        itm.Add("main")
        itm.Add("martha's vineyard")
        itm.Add("nantucket island")
        itm.Add("manhattan")
        itm.Add("staten island")
        itm.Add("long island")
        itm.Add("san juan island")
        itm.Add("lopez island")
        itm.Add("orcas island")
        itm.Add("whidbey island")

        lst_Regions.ItemsSource = itm

    End Sub

    ''' <summary>
    ''' Department names, with "department:island" for offshore parts and ":1" or ":2" for further
    ''' pieces of one department, e.g. "Hautes-Pyrenees:1". The order is kept as written and is not
    ''' alphabetical, so a new entry can go anywhere.
    ''' </summary>
    Public Sub LoadFrance()

        itm.Clear()


        itm.Add("Nord")
        itm.Add("Pas-de-Calais")
        itm.Add("Somme")
        itm.Add("Nord:1")
        itm.Add("Ardennes")
        itm.Add("Seine-Maritime")
        itm.Add("Aisne")
        itm.Add("Oise")
        itm.Add("Manche")
        itm.Add("Meuse")
        itm.Add("Meurthe-et-Moselle")
        itm.Add("Moselle")
        itm.Add("Eure")
        itm.Add("Calvados")
        itm.Add("Marne")
        itm.Add("Val-Doise")
        itm.Add("Yvelines")
        itm.Add("Seine-et-Marne")
        itm.Add("Bas-Rhin")
        itm.Add("Seine-Saint-Denis")
        itm.Add("Orne")
        itm.Add("Hauts-de-Seine")
        itm.Add("Eure-et-Loir")
        itm.Add("Paris")
        itm.Add("Cotes-Darmor")
        itm.Add("Val-de-Marne")
        itm.Add("Cotes-Darmor:I. de Brehat")
        itm.Add("Essonne")
        itm.Add("Finistere:I. de Batz")
        itm.Add("Finistere")
        itm.Add("Aube")
        itm.Add("Ille-et-Vilaine")
        itm.Add("Haute-Marne")
        itm.Add("Mayenne")
        itm.Add("Vosges")
        itm.Add("Sarthe")
        itm.Add("Finistere:I. d'Ouessant")
        itm.Add("Yonne")
        itm.Add("Loiret")
        itm.Add("Haut-Rhin")
        itm.Add("Morbihan")
        itm.Add("Loir-et-Cher")
        itm.Add("Cote-Dor")
        itm.Add("Haute-Saone")
        itm.Add("Loire-Atlantique")
        itm.Add("Maine-et-Loire")
        itm.Add("Territoire de Belfort")
        itm.Add("Indre-et-Loire")
        itm.Add("Morbihan:I. de Groix")
        itm.Add("Cher")
        itm.Add("Nievre")
        itm.Add("Doubs")
        itm.Add("Morbihan:I. Houat")
        itm.Add("Morbihan:Belle Ile")
        itm.Add("Morbihan:I. Hoedic")
        itm.Add("Jura")
        itm.Add("Indre")
        itm.Add("Vienne")
        itm.Add("Saone-et-Loire")
        itm.Add("Deux-Sevres")
        itm.Add("Vendee")
        itm.Add("Vendee:I. de Noirmoutier")
        itm.Add("Allier")
        itm.Add("Vendee:I. d'Yeu")
        itm.Add("Ain")
        itm.Add("Haute-Savoie")
        itm.Add("Creuse")
        itm.Add("Haute-Vienne")
        itm.Add("Charente-Maritime")
        itm.Add("Rhone")
        itm.Add("Puy-de-Dome")
        itm.Add("Charente-Maritime:I. de Re")
        itm.Add("Loire")
        itm.Add("Charente")
        itm.Add("Charente-Maritime:I. d'Oleron")
        itm.Add("Savoie")
        itm.Add("Isere")
        itm.Add("Correze")
        itm.Add("Dordogne")
        itm.Add("Gironde")
        itm.Add("Cantal")
        itm.Add("Haute-Loire")
        itm.Add("Drome")
        itm.Add("Ardeche")
        itm.Add("Hautes-Alpes")
        itm.Add("Lot")
        itm.Add("Lozere")
        itm.Add("Aveyron")
        itm.Add("Lot-et-Garonne")
        itm.Add("Alpes-de-Haute-Provence")
        itm.Add("Landes")
        itm.Add("Gard")
        itm.Add("Vaucluse:Enclave des Papes")
        itm.Add("Tarn-et-Garonne")
        itm.Add("Alpes-Maritimes")
        itm.Add("Vaucluse")
        itm.Add("Tarn")
        itm.Add("Gers")
        itm.Add("Herault")
        itm.Add("Bouches-du-Rhone")
        itm.Add("Haute-Garonne")
        itm.Add("Var")
        itm.Add("Hautes-Pyrenees")
        itm.Add("Pyrenees-Atlantiques")
        itm.Add("Aude")
        itm.Add("Hautes-Pyrenees:1")
        itm.Add("Ariege")
        itm.Add("Hautes-Pyrenees:2")
        itm.Add("Var:Iles d'Hyeres:I. du Levant")
        itm.Add("Var:Iles d'Hyeres:I. de Porquerolles")
        itm.Add("Var:Iles d'Hyeres:I. de Port Cros")
        itm.Add("Haute-Corse")
        itm.Add("Pyrenees-Orientales")
        itm.Add("Corse du Sud")

        lst_Regions.ItemsSource = itm

    End Sub

    ''' <summary>
    ''' Provinces, with "province:island" rows and one two-level form ("Trapani:I. Le Egadi:I.
    ''' Levanzo"). Some names repeat (Venezia three times; Udine, Gorizia, Arezzo, Avellino, Sassari
    ''' and Caltanissetta twice), and each copy is a separate row and a separate filter match.
    ''' </summary>
    Public Sub LoadItaly()
        itm.Clear()

        itm.Add("Bolzano-Bozen")
        itm.Add("Belluno")
        itm.Add("Udine")
        itm.Add("Sondrio")
        itm.Add("Trento")
        itm.Add("Novara")
        itm.Add("Pordenone")
        itm.Add("Brescia")
        itm.Add("Como")
        itm.Add("Varese")
        itm.Add("Treviso")
        itm.Add("Bergamo")
        itm.Add("Gorizia")
        itm.Add("Vicenza")
        itm.Add("Aosta")
        itm.Add("Vercelli")
        itm.Add("Venezia")
        itm.Add("Verona")
        itm.Add("Trieste")
        itm.Add("Milano")
        itm.Add("Udine")
        itm.Add("Gorizia")
        itm.Add("Padova")
        itm.Add("Torino")
        itm.Add("Cremona")
        itm.Add("Venezia")
        itm.Add("Venezia:Lido")
        itm.Add("Mantova")
        itm.Add("Pavia")
        itm.Add("Venezia:Pellestrina")
        itm.Add("Venezia")
        itm.Add("Alessandria")
        itm.Add("Rovigo")
        itm.Add("Piacenza")
        itm.Add("Asti")
        itm.Add("Parma")
        itm.Add("Reggio Emilia")
        itm.Add("Ferrara")
        itm.Add("Modena")
        itm.Add("Cuneo")
        itm.Add("Bologna")
        itm.Add("Genova")
        itm.Add("Ravenna")
        itm.Add("Savona")
        itm.Add("Massa-Carrara")
        itm.Add("La Spezia")
        itm.Add("Forli'")
        itm.Add("Lucca")
        itm.Add("Firenze")
        itm.Add("Pistoia")
        itm.Add("Imperia")
        itm.Add("Pesaro e Urbino")
        itm.Add("Arezzo")
        itm.Add("Pisa")
        itm.Add("Arezzo")
        itm.Add("Ancona")
        itm.Add("Livorno")
        itm.Add("Perugia")
        itm.Add("Siena")
        itm.Add("Macerata")
        itm.Add("Ascoli Piceno")
        itm.Add("Grosseto")
        itm.Add("Livorno:I. di Capraia")
        itm.Add("Terni")
        itm.Add("Teramo")
        itm.Add("Livorno:I. d'Elba")
        itm.Add("Viterbo")
        itm.Add("Rieti")
        itm.Add("Livorno:I. Pianosa")
        itm.Add("L'Aquila")
        itm.Add("Pescara")
        itm.Add("Chieti")
        itm.Add("Grosseto:I. di Giglio")
        itm.Add("Grosseto:I. di Montecristo")
        itm.Add("Roma")
        itm.Add("Campobasso")
        itm.Add("Foggia")
        itm.Add("Frosinone")
        itm.Add("Isernia")
        itm.Add("Latina")
        itm.Add("Caserta")
        itm.Add("Benevento")
        itm.Add("Bari")
        itm.Add("Avellino")
        itm.Add("Sassari:I. Maddalena")
        itm.Add("Sassari")
        itm.Add("Sassari:I. Caprera")
        itm.Add("Avellino")
        itm.Add("Potenza")
        itm.Add("Sassari:I. Asinara")
        itm.Add("Napoli")
        itm.Add("Latina:I. di Ponza")
        itm.Add("Sassari")
        itm.Add("Brindisi")
        itm.Add("Nuoro")
        itm.Add("Salerno")
        itm.Add("Matera")
        itm.Add("Taranto")
        itm.Add("Napoli:I. di Procida")
        itm.Add("Napoli:I. d'Ischia")
        itm.Add("Napoli:I. di Capri")
        itm.Add("Lecce")
        itm.Add("Oristano")
        itm.Add("Cosenza")
        itm.Add("Cagliari")
        itm.Add("Catanzaro")
        itm.Add("Cagliari:I. S. Pietro")
        itm.Add("Messina:I. Stromboli")
        itm.Add("Palermo:I. di Ustica")
        itm.Add("Messina:I. Panarea")
        itm.Add("Reggio Calabria")
        itm.Add("Messina:I. Salina")
        itm.Add("Messina:I. Filicudi")
        itm.Add("Messina:I. Alicudi")
        itm.Add("Messina:I. Lipari")
        itm.Add("Messina:I. Vulcano")
        itm.Add("Messina")
        itm.Add("Palermo")
        itm.Add("Trapani")
        itm.Add("Trapani:I. Le Egadi:I. Levanzo")
        itm.Add("Trapani:I. Le Egadi:I. Marettimo")
        itm.Add("Catania")
        itm.Add("Trapani:I. Le Egadi:I. Grande")
        itm.Add("Trapani:I. Le Egadi:I. Favignana")
        itm.Add("Enna")
        itm.Add("Caltanissetta")
        itm.Add("Agrigento")
        itm.Add("Caltanissetta")
        itm.Add("Siracusa")
        itm.Add("Ragusa")
        itm.Add("Trapani:I. di Pantelleria")
        itm.Add("Agrigento:I. di Linosa")
        itm.Add("Agrigento:I. di Lampedusa")


        lst_Regions.ItemsSource = itm

    End Sub


    ''' <summary>
    ''' Island names use dots instead of spaces and have no colon sub-parts.
    ''' </summary>
    Public Sub LoadNZ()
        itm.Clear()

        itm.Add("North.Island")
        itm.Add("South.Island")
        itm.Add("Stewart.Island")
        itm.Add("Great.Barrier.Island")
        itm.Add("Resolution.Island")
        itm.Add("Little.Barrier.Island")
        itm.Add("D'Urville.Island")
        itm.Add("Arapawa.Island")
        itm.Add("Waiheke.Island")
        itm.Add("Matakana.Island")
        itm.Add("Secretary.Island")
        itm.Add("Long.Island")
        itm.Add("Kawau.Island")
        itm.Add("Rangitoto.Island")
        itm.Add("Ponui.Island")
        itm.Add("Motutapu.Island")
        itm.Add("Kapiti.Island")
        itm.Add("Rabbit.Island")
        itm.Add("Codfish.Island")
        itm.Add("Ruapuke.Island")
        itm.Add("Coal.Island")
        itm.Add("Anchor.Island")

        lst_Regions.ItemsSource = itm

    End Sub

#End Region


    ''' <summary>
    ''' Disables the filter, the selection text and the list but clears nothing. Text already typed
    ''' in txt_selectedRegions is still read by Button_Click_1 when the dataset is created.
    ''' </summary>
    Private Sub rb_isWorld_Checked(sender As Object, e As Windows.RoutedEventArgs)
        Try
            ' While firstLoad is True the event is ignored, so a radio button checked during
            ' window setup leaves the controls' enabled state as it is.
            If firstLoad = False Then

                txt_Filter.IsEnabled = False
                txt_selectedRegions.IsEnabled = False
                lst_Regions.IsEnabled = False

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counterpart that turns the same three controls back on, under the same firstLoad guard.
    ''' </summary>
    Private Sub RadioButton_Checked(sender As Object, e As Windows.RoutedEventArgs)
        Try
            If firstLoad = False Then

                txt_Filter.IsEnabled = True
                txt_selectedRegions.IsEnabled = True
                lst_Regions.IsEnabled = True

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebinds lst_Regions on each keystroke. It never modifies itm, so the full list stays
    ''' available for the next search.
    ''' </summary>
    Private Sub txt_Filter_TextChanged(sender As Object, e As Controls.TextChangedEventArgs)
        Try

            ' Empty text rebinds the full itm list, undoing any earlier filter.
            If txt_Filter.Text = "" Then
                lst_Regions.ItemsSource = itm
                Exit Sub
            End If

            ' One character changes nothing, and the list keeps whatever it showed last. For
            ' example, deleting "ne" down to "n" still shows the "ne" matches.
            If txt_Filter.Text.Length > 1 Then

                Dim par_itm As New List(Of String)

                ' Case-insensitive substring test into a fresh list. With LoadState and the filter
                ' "NE", rows such as "nevada", "maine", "new jersey" and "tennessee" match,
                ' because both sides are lowercased first.
                For i As Integer = 0 To itm.Count - 1
                    If itm(i).ToLower.Contains(txt_Filter.Text.ToLower) = True Then
                        par_itm.Add(itm(i))
                    End If
                Next
                lst_Regions.ItemsSource = par_itm
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the "New" path builds anything. Every other CreationMode value just records the click
    ''' in isApply and closes.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As Windows.RoutedEventArgs)
        Try

            If CreationMode = "New" Then

                Dim new_name As String = txt_DatasetNAme.Text.ToString

                ' lst_DataSets holds Object items, so ds.Name is late-bound and compared exactly,
                ' case included; "Data" and "data" count as different names.
                For Each ds As Object In My.Application.lst_DataSets

                    If ds.Name = new_name Then
                        MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        txt_DatasetNAme.Focus()
                        txt_DatasetNAme.SelectAll()
                        Exit Sub
                    End If
                Next


                ' The empty name is rejected here, before anything is added to lst_DataSets.
                If txt_DatasetNAme.Text = "" Then
                    MessageBox.Show("Set new dataset name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    Exit Sub
                End If

                ' The dataset is registered before its map object is built and rendered.
                ' ExecuteInR only sends the script to R: an R error shows in the Log panel and the
                ' dataset stays listed, so its step can be fixed and run again.
                Dim ds2 As New DataProcClass.DataSet2(new_name)
                My.Application.lst_DataSets.Add(ds2)


                'create new object with parameters in ds2
                Dim obj As New maps(ds2)
                ds2.Objects.Add(obj)

                ' The maps object takes the window's current Mode as its Map value.
                obj.Map = Mode

                ' With no regions typed, SelectedRegions is never assigned here, so obj keeps
                ' whatever value it already had.
                If txt_selectedRegions.Text <> "" Then

                    ' Example: the text "ohio", "utah", plus a trailing space. Trim drops that
                    ' space, so the ", " test fails and the "," test strips the comma, giving
                    ' c("ohio", "utah").
                    Dim s As String = txt_selectedRegions.Text.Trim

                    If s.EndsWith(", ") = True Then

                        s = s.Substring(0, s.Length - 2)
                    End If

                    If s.EndsWith(",") = True Then

                        s = s.Substring(0, s.Length - 1)
                    End If


                    ' The quoted names inside c(...) form an R character vector literal. A name
                    ' containing a double quote would end its string early.
                    obj.SelectedRegions = "c(" & s & ")"

                End If


                ' Runs only after obj is fully set, so the R script sees Map and SelectedRegions.
                ds2.ExecuteInR(True)

                ' Closes only when no exception occurred. On an error the catch below swallows it
                ' and the window stays open, even though ds2 may already be in lst_DataSets.
                Me.Close()

            Else

                ' Nothing is validated or built on this path; the flag is the only effect besides
                ' closing.
                isApply = True
                Me.Close()

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Cancel closes without setting isApply or adding a dataset. It has no Try, unlike the other
    ''' handlers.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Appends each selected row as a quoted name followed by ", ". The loop variable named itm
    ''' hides the class-level list inside the loop. Repeated clicks append the same name again, and
    ''' the trailing separator is removed later by Button_Click_1.
    ''' </summary>
    Private Sub lst_Regions_MouseDoubleClick(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        Try

            For Each itm As Object In lst_Regions.SelectedItems
                txt_selectedRegions.Text = txt_selectedRegions.Text & """" & itm & """" & ", "

            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enter does the same as a double-click. Because it fires on KeyUp, holding Enter adds the
    ''' selection once, when the key is released.
    ''' </summary>
    Private Sub lst_Regions_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs) Handles lst_Regions.KeyUp
        Try

            If e.Key = Key.Enter Then

                For Each itm As Object In lst_Regions.SelectedItems
                    txt_selectedRegions.Text = txt_selectedRegions.Text & """" & itm & """" & ", "

                Next
            End If


        Catch ex As Exception

        End Try
    End Sub
End Class
