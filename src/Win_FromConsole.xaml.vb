' Dialog that registers a new dataset whose content comes from an R console expression typed by
' the user. On load it proposes a default name. Pressing Enter in the expression box or clicking
' the create button runs the same validation and creation path. A new name is cleaned, checked
' against every existing dataset and plot name, and then wrapped as a DataSet2 holding one
' from_console object that is executed in R.
Imports System.Text.RegularExpressions

''' <summary>
''' Interaction logic for Win_FromConsole.xaml
''' </summary>
Partial Public Class win_FromConsole
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_Click_1(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' The expression box is checked before the name box, so when both are empty only the
            ' expression error is shown.
            If txt_dataset.Text <> "" Then
                If txt_name.Text <> "" Then
                    Dim dataset_name As String = txt_name.Text
                    Select Case dataset_name
                        Case ""

                        Case Else
                            ' Removes each character listed in the alternation from the name once
                            ' whitespace has been stripped.
                            Dim rgx As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                            ' Spaces, line breaks and tabs are removed everywhere, not just at the
                            ' ends, so " My Data " becomes "MyData".
                            dataset_name = dataset_name.Trim.Replace(" ", "").Replace(vbNewLine, "").Replace(vbTab, "")
                            Dim result As String = rgx.Replace(dataset_name, "")

                            ' Uniqueness is tested on the cleaned name, so a typed name that
                            ' differs only in stripped characters still collides with an existing
                            ' one.
                            For x = 0 To My.Application.lst_DataSets.Count - 1
                                If result = My.Application.lst_DataSets(x).Name Then
                                    System.Windows.MessageBox.Show("Name of your plot must be unique.", "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
                                    Exit Sub
                                End If
                            Next
                            For x = 0 To My.Application.lst_Plot.Count - 1
                                If result = My.Application.lst_Plot(x).Name Then

                                    System.Windows.MessageBox.Show("Name of your plot must be unique.", "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
                                    Exit Sub
                                End If
                            Next

                            ' If the cleaned name is empty, nothing happens and the dialog stays
                            ' open with no message.
                            If result <> "" Then
                                ' The dataset joins lst_DataSets before its object is attached and
                                ' before ExecuteInR runs.
                                Dim rs As New DataProcClass.DataSet2(result)
                                My.Application.lst_DataSets.Add(rs)
                                Dim r As New DataProcClass.from_console(rs)
                                r.dataset = txt_dataset.Text

                                rs.Objects.Add(r)
                                rs.ExecuteInR(True)

                                Me.Close()
                            End If
                    End Select
                Else
                    System.Windows.MessageBox.Show("Setup the dataset name.", "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
                End If
            Else
                System.Windows.MessageBox.Show("Define dataset from R Console.", "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub win_FromConsole_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Proposes the next ordinal, so with two datasets already present the box shows "Data3".
        ' That name can still clash with an existing one, which the uniqueness check then catches.
        txt_name.Text = "Data" & (My.Application.lst_DataSets.Count + 1)
        txt_dataset.Focus()
    End Sub

    Private Sub txt_dataset_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txt_dataset.KeyUp
        If e.Key = System.Windows.Input.Key.Enter Then
            ' Reuses the create handler; it ignores both arguments, so passing Nothing is
            ' harmless.
            Button_Click_1(Nothing, Nothing)
        End If

    End Sub
End Class
