' Code-behind for a WPF window that, on its first Loaded event, picks a loader by the Mode string,
' binds the itm list to lst_Regions, and hides the dataset name controls unless CreationMode is
' "New". Callers must set Mode and CreationMode before the window loads.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class win_Map_World
    Inherits Window

    Dim itm As New List(Of String)
    ''' <summary>
    ''' Keeps the Loaded handler's setup to one run if Loaded fires again.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Public Mode As String = ""
    Public isApply As Boolean = False
    Public CreationMode As String = "New"
    Public currentMapObj As DataProcClass.maps

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub win_Map_World_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            If firstLoad Then
                ' The match is case-sensitive, so an empty or unmatched Mode runs no loader and
                ' binds itm as it stands.
                If Mode = "world" Then
                    LoadAll()
                ElseIf Mode = "county" Then
                    LoadCounty()
                ElseIf Mode = "state" Then
                    LoadState()
                ElseIf Mode = "usa" Then
                    LoadUSA()
                ElseIf Mode = "france" Then
                    LoadFrance()
                ElseIf Mode = "italy" Then
                    LoadItaly()
                ElseIf Mode = "nz" Then
                    LoadNZ()
                End If
                lst_Regions.ItemsSource = itm
                ' Any value other than exactly "New", such as "Edit", hides the name label and
                ' box.
                If CreationMode <> "New" Then
                    lbl_datasetName.Visibility = Windows.Visibility.Collapsed
                    txt_DatasetNAme.Visibility = Windows.Visibility.Collapsed
                End If
                ' This is only reached when no exception was thrown, so a failed load leaves
                ' firstLoad True and the next Loaded event retries.
                firstLoad = False
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
