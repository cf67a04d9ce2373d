''' <summary>
''' Binds a discrete shape-scale object to this form: on first load it hands the object to the
''' embedded scale_prop editor and mirrors its solid flag into cb_solid. After that, the checkbox
''' handlers write the flag back.
''' </summary>
Public Class prop_scale_shape_discrete
    Public CurrentObject As DataClass.scale_shape_discrete
    Dim firstLoad As Boolean = True

#Region "Form"
    Private Sub prop_scale_shape_discrete_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            If CurrentObject.solid = True Then
                cb_solid.IsChecked = True
            Else
                cb_solid.IsChecked = False
            End If
            firstLoad = False
        End If
    End Sub
#End Region
    Private Sub cb_solid_Checked(sender As Object, e As RoutedEventArgs)
        ' Skipped while loading, since setting cb_solid from the object raises Checked or
        ' Unchecked before firstLoad turns False.
        If firstLoad = False Then
            CurrentObject.solid = True
        End If
    End Sub

    Private Sub cb_solid_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.solid = False
        End If
    End Sub
End Class
