Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Picker that replaces one geom layer with a layer of another geom. The caller sets oldGeom,
''' opens the window with ShowDialog and, when isApplied is True, puts newGeom in oldGeom's place.
''' </summary>
Public Class win_switch_geometry
    Public oldGeom As Object
    Public newGeom As Object
    Public isApplied As Boolean = False

    Private Sub win_switch_geometry_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            lbl_Old.Text = "Replace " & oldGeom.Text & " with:"
            ' The geoms are the DataClass classes named geom_ whose constructor takes the plot, the
            ' ones Functions.AddGeomToPlot builds with the plot.
            Dim Items As New List(Of String)
            For Each t As Type In GetType(DataClass).GetNestedTypes()
                If Not t.Name.StartsWith("geom_") OrElse IsNothing(t.GetConstructor({GetType(Plot)})) Then Continue For
                Dim gName As String = t.Name
                ' The free edition offers only the geometries that AddGeomToPlot lets it add.
                If run.isRegistered = False AndAlso
                    gName <> "geom_point" And
                    gName <> "geom_bar" And
                    gName <> "geom_col" And
                    gName <> "geom_text" And
                    gName <> "geom_line" And
                    gName <> "geom_path" Then
                    Continue For
                End If
                Items.Add(gName)
            Next
            Items.Sort()
            lst_Geoms.ItemsSource = Items
            If Items.Contains(oldGeom.Text) Then lst_Geoms.SelectedItem = oldGeom.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        isApplied = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the chosen geom for the current plot and carries over the layer's data, filter and
    ''' x, y and group mappings. Other settings start from the new geom's defaults.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            If lst_Geoms.SelectedIndex < 0 Then Exit Sub
            Dim myDef As cPlotDefinition = CType(My.Application.MainWindow, MainWindow).myPlotDefinition
            newGeom = Activator.CreateInstance(GetType(DataClass).GetNestedType(lst_Geoms.SelectedItem.ToString), New Object() {myDef.CurrentPlot})
            Try
                newGeom.aes.Data = oldGeom.aes.Data
                newGeom.aes.DataFilter = oldGeom.aes.DataFilter
                newGeom.aes.x = oldGeom.aes.x
                newGeom.aes.y = oldGeom.aes.y
                newGeom.aes.group = oldGeom.aes.group
            Catch ex As Exception
                ' A layer without these members keeps the new geom's defaults.
            End Try
            isApplied = True
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lst_Geoms_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        Button_Click_1(Nothing, Nothing)
    End Sub
End Class
