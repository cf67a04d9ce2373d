Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Norvetix.cPlotDefinition.cPlotList

Partial Public Class cPlotDefinition
    Inherits UserControl


    'PLOT OBJECT MOVEMENT & DELETE BUTTONS
    Private Sub MovePlotObjectUp()
        ' SelectedItem is an Object, so iPosition is bound at run time, and an entry without it
        ' throws MissingMemberException. Moves only change iPosition and rebuild the list; unlike
        ' deletion, they do not save to the worksheet here.
        If ListBox_Options.SelectedItem Is Nothing Then Exit Sub

        'Get current possition:
        Dim iPos = ListBox_Options.SelectedItem.iPosition

        'Get object to move from:
        'And object to move to:
        Dim alreadHasPosition = False
        Dim selectedObject = Nothing
        Dim previousObject = Nothing

        ' The scan runs before the floor check. If several entries share iPos, the last one in
        ' list order becomes selectedObject.
        For Each opt In ListBox_Options.Items
            If opt.iPosition = iPos Then
                selectedObject = opt
            End If
            If opt.iPosition = iPos - 1 Then
                alreadHasPosition = True
                previousObject = opt
            End If
        Next

        'if the item already has the minimum possition. Exit:
        If iPos = 0 Or iPos = 1 Then Exit Sub

        ' Positions 0 and 1 have already exited, so moving up never goes below 1. If a neighbour
        ' sits at iPos - 1 the two swap (items at 3 and 2 become 2 and 3); if there is a gap, the
        ' item just drops by one.
        If alreadHasPosition = False Then

            'if the previous object does not yet have a position change then set this one:
            selectedObject.iPosition -= 1

        Else

            'if the previous object already has a new position change then make it bigger by one.
            previousObject.iPosition += 1

            'And move this one back by -1
            selectedObject.iPosition -= 1

        End If

        'Refresh list:
        PopulatePlotObjectList()
    End Sub

    Private Sub MovePlotObjectDown()
        If ListBox_Options.SelectedItem Is Nothing Then Exit Sub

        'Get current possition:
        Dim iPos = ListBox_Options.SelectedItem.iPosition

        'Get object to move from:
        'And object to move to:
        Dim alreadHasPosition = False
        Dim selectedObject = Nothing
        Dim previousObject = Nothing

        For Each opt In ListBox_Options.Items
            If opt.iPosition = iPos Then
                selectedObject = opt
            End If
            If opt.iPosition = iPos + 1 Then
                alreadHasPosition = True
                previousObject = opt
            End If
        Next

        'if the item already has the max possition. Exit:
        If iPos = cPlot.iPolygonMaxShapeDepth Or iPos = cPlot.iPolygonMaxShapeDepth - 1 Then Exit Sub

        ' Both iPolygonMaxShapeDepth and one below it stop the move, so the highest position
        ' reached is iPolygonMaxShapeDepth - 1. Otherwise this uses the same swap-or-step rule as
        ' moving up, mirrored.
        If alreadHasPosition = False Then

            'if the next object does not yet have a position change then set this one:
            selectedObject.iPosition += 1

        Else

            'if the next object already has a new position change then make it smaller by one.
            previousObject.iPosition -= 1

            'And move this one forward by +1
            selectedObject.iPosition += 1

        End If

        'Refresh list:
        PopulatePlotObjectList()
    End Sub

    Private Sub DeletePlotObjects()
        If ListBox_Options.SelectedItem Is Nothing Then Exit Sub

        ' The entry's sType is passed as the name, so deletion is keyed on the type name rather
        ' than on the selected entry itself.
        SelectedPlot.DeleteObjectsByName(ListBox_Options.SelectedItem.sType)

        'Save Changes:
        SaveSelectedPlotToWorksheet()

        'Refresh the list:
        PopulatePlotObjectList()
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        MovePlotObjectUp()
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        MovePlotObjectDown()
    End Sub


    '4 BUTTON POSITIONING
    Private Sub MovePlotObjectRight()
        If ListBox_Options.SelectedItem Is Nothing Then Exit Sub

        'Get current possition:
        Dim iPos = ListBox_Options.SelectedItem.iPosition

        'Get object to move from:
        'And object to move to:
        Dim alreadHasPosition = False
        Dim selectedObject = Nothing
        Dim previousObject = Nothing

        For Each opt In ListBox_Options.Items
            If opt.iPosition = iPos Then
                selectedObject = opt
            End If
            If opt.iPosition = iPos + 1 Then
                alreadHasPosition = True
                previousObject = opt
            End If
        Next

        'if the item already has the max possition. Exit:
        If iPos = 3 Then Exit Sub

        ' Position 3 is the limit, so an item at 1 moves into 2 (swapping with any occupant) and
        ' an item at 2 moves into 3.
        If alreadHasPosition = False Then

            'if the next object does not yet have a position change then set this one:
            selectedObject.iPosition += 1

        Else

            'if the next object already has a new position change then make it smaller by one.
            previousObject.iPosition -= 1

            'And move this one forward by +1
            selectedObject.iPosition += 1

        End If

        'Refresh list:
        PopulatePlotObjectList()
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        MovePlotObjectRight()
    End Sub


    Private Sub MovePlotObjectMiddle()

        If ListBox_Options.SelectedItem Is Nothing Then Exit Sub

        'Get current possition:
        Dim iPos = ListBox_Options.SelectedItem.iPosition

        'Get object to move from:
        'And object to move to:
        Dim alreadHasPosition = False

        For Each opt In ListBox_Options.Items
            If opt.iPosition = 2 Then
                alreadHasPosition = True
                Exit For
            End If
        Next

        ' The middle is slot 2 and is never taken by force. If any entry already holds 2, nothing
        ' changes; otherwise the first entry at iPos takes it, even if another entry shares that
        ' position.
        If alreadHasPosition = True Then Exit Sub

        For Each opt In ListBox_Options.Items
            If opt.iPosition = iPos Then
                opt.iPosition = 2
                Exit For
            End If
        Next

        'Refresh list:
        PopulatePlotObjectList()
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        MovePlotObjectMiddle()
    End Sub

    Private Sub MovePlotObjectLeft()

        If ListBox_Options.SelectedItem Is Nothing Then Exit Sub

        'Get current possition:
        Dim iPos = ListBox_Options.SelectedItem.iPosition

        'Get object to move from:
        'And object to move to:
        Dim alreadHasPosition = False

        For Each opt In ListBox_Options.Items
            If opt.iPosition = 1 Then
                alreadHasPosition = True
                Exit For
            End If
        Next

        ' Same rule for the left slot 1: an occupied slot blocks the move.
        If alreadHasPosition = True Then Exit Sub

        For Each opt In ListBox_Options.Items
            If opt.iPosition = iPos Then
                opt.iPosition = 1
                Exit For
            End If
        Next

        'Refresh list:
        PopulatePlotObjectList()
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        MovePlotObjectLeft()
    End Sub

    Private Sub Image_MouseDown_2(sender As Object, e As MouseButtonEventArgs)

        If ListBox_Options.SelectedItem Is Nothing Then Exit Sub
        ' Only value-label entries can be removed here; any other origin leaves the plot
        ' unchanged.
        If TypeOf ListBox_Options.SelectedItem.oOrigin Is cPlotValueLabel = False Then Exit Sub
        Dim oPlotObject = ListBox_Options.SelectedItem.oOrigin

        'Remove from display items:
        For Each plotObject In SelectedPlot.oPlotObjects(cPlot.ePlotLayer.eText)
            ' Objects are matched by sName, not by reference. Only the first match is removed, and
            ' leaving the loop right after Remove stops the changed collection from being
            ' enumerated further.
            If plotObject.sName = oPlotObject.sName Then
                SelectedPlot.oPlotObjects(cPlot.ePlotLayer.eText).Remove(plotObject)
                Exit For
            End If
        Next

        'For refresh purposes: 
        UpdateControlFromPlotValue(oPlotObject)

        'Save Changes:
        SaveSelectedPlotToWorksheet()

        ' The list is rebuilt only while it still has entries; otherwise the save above is the
        ' last step.
        If ListBox_Options.Items Is Nothing Then Exit Sub
        If ListBox_Options.Items.Count = 0 Then Exit Sub

        PopulatePlotObjectList()
    End Sub

    Private Sub Image_MouseDown(sender As Object, e As MouseButtonEventArgs)

        UpdateValueFromControl()

    End Sub

    Private Sub Image_MouseDown_1(sender As Object, e As MouseButtonEventArgs)

        ColourImageOptions_MouseDown(sender, e)

    End Sub


End Class
