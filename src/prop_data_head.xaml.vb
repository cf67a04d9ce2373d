' Edits the n value of a late-bound CurrentObject through txt_n. On the first Loaded event it
' copies n into the box and labels two menu items "First" if the object's Text is "data_head" and
' "Last" otherwise. After that, any change to txt_n is written back to n. Pressing Return runs the
' main window's plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_data_head
    Public CurrentObject
    ''' <summary>
    ''' Stays True while Loaded fills txt_n, because setting Text raises TextChanged. Once False,
    ''' later Loaded events leave the fields alone.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_data_head_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_n.Text = CurrentObject.n
            If CurrentObject.Text = "data_head" Then
                menu1.Header = "Select First 5"
                menu2.Header = "Select All But First 5"
            Else
                menu1.Header = "Select Last 5"
                menu2.Header = "Select All But Last 5"
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.n = txt_n.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The item's Tag becomes the box text, and TextChanged then stores it into n.
        txt_n.Text = sender.Tag
    End Sub
End Class
