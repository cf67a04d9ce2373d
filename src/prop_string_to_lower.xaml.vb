' Binds CurrentObject's colNAme, locale and col to two text boxes and a combo box. The first
' Loaded event fills the controls from the object and offers, as col choices, the output columns
' of an earlier step in the same parent list. After that, each change handler copies the user's
' edit back to the object. The firstLoad flag keeps values set during loading from being written
' back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Partial Public Class prop_string_to_lower

  ''' <summary>
  ''' Declared as Object, so its members are resolved by late binding at run time; it must be
  ''' assigned before the panel loads.
  ''' </summary>
  Public CurrentObject As Object
  Dim firstLoad As Boolean = True


  ''' <summary>
  ''' Pressing Enter runs the plot through the main window's plot definition.
  ''' </summary>
  Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
    If e.Key = Key.Enter Then
      CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End If
  End Sub

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub prop_string_to_lower_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' Loaded can fire again when the panel re-enters the visual tree, so the flag limits filling
    ' the controls to the first time.
    If firstLoad Then
      txt_col_name.Text = CurrentObject.colNAme
      txt_locale.Text = CurrentObject.locale

      Dim res As New List(Of String)
      Dim index As Integer = 0
      index = CurrentObject.parent.Objects.IndexOf(CurrentObject)
      If index > 0 Then
        Dim pos As Integer

        For counter As Integer = index - 1 To 0 Step -1
          If CurrentObject.parent.Objects(counter).IsEnabled And _
            CurrentObject.parent.Objects(counter).Info.Final_Columns.Count > 0 Then
            pos = counter
            Exit For
          End If
        Next

        For counter As Integer = 0 To CurrentObject.parent.Objects(pos).Info.Final_Columns.count - 1
          res.Add(CurrentObject.parent.Objects(pos).Info.Final_Columns(counter))
        Next

        cb_variable.ItemsSource = res
        If CurrentObject.col <> "" Then
          If res.Contains(CurrentObject.col) Then
            cb_variable.SelectedItem = CurrentObject.col
          Else
            CurrentObject.col = ""
          End If
        End If
      End If
      firstLoad = False
    End If
  End Sub

  Private Sub cb_variable_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
    If firstLoad = False Then
      CurrentObject.col = cb_variable.SelectedItem
    End If
  End Sub

  Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
    If firstLoad = False Then
      CurrentObject.colNAme = txt_col_name.Text
    End If
  End Sub

  Private Sub txt_locale_TextChanged(sender As Object, e As TextChangedEventArgs)
    If firstLoad = False Then
      CurrentObject.locale = txt_locale.Text
    End If
  End Sub

End Class
