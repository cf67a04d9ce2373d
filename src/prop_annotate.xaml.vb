''' <summary>
''' Property panel for a DataClass.annotate object. On the first Loaded event it passes the object
''' and its m_geom to txt_stat_geom with AreAES False and refreshes it, then mirrors na_rm into the
''' checkbox. The Checked and Unchecked handlers write the box state back, and Enter in the data box
''' runs the plot.
''' </summary>
Public Class prop_annotate

    Private _CurrentObject As DataClass.annotate
    Public Property CurrentObject() As DataClass.annotate
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.annotate)
            _CurrentObject = value
        End Set
    End Property

    Public firstLoad As Boolean = True

    Private Sub prop_annotate_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad = True Then
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.AreAES = False
            txt_stat_geom.RefreshGUI()

            Dim lstDts As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lstDts.Add(My.Application.lst_DataSets(i).Name)
            Next

            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            ' This only prevents initialising again. The checkbox handlers do not test it and
            ' write na_rm whenever they fire.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


End Class
