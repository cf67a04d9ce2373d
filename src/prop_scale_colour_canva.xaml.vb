' On first load, passes CurrentObject to the scale editor and fills the palette list, preselecting
' the object's current palette.
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class prop_scale_colour_canva
    Inherits System.Windows.Controls.UserControl

#Region "Members"
    Public CurrentObject As Object
    Dim firstLoad As Boolean = True
    Dim Itms As New List(Of Itm)
#End Region

#Region "Init"
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub prop_scale_colour_canva_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can fire again when the control re-enters the visual tree, so this flag keeps the
        ' setup to one run.
        If firstLoad Then

            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            Dim Itms As New List(Of Itm)

            Itms = LoadItems()
            txt_palette.ItemsSource = Itms
            For i = 0 To Itms.Count - 1
                ' This late-bound name match selects the first hit, and if no name matches,
                ' nothing is selected.
                If CurrentObject.palette = Itms(i).Name Then
                    txt_palette.SelectedItem = Itms(i)
                    Exit For
                End If
            Next i

            firstLoad = False
        End If
    End Sub

#End Region

End Class
