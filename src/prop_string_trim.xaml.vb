' Edits a DataProcClass.string_trim step through a text box for colNAme and combo boxes for side
' and col. On the first Loaded event the controls are filled from the object, with col choices
' taken from the output columns of the nearest earlier enabled step in parent.Objects. After that,
' the change handlers copy edits back. firstLoad stops values set while loading from being written
' back to the object.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Partial Public Class prop_string_trim

  Public CurrentObject As DataProcClass.string_trim
  Dim firstLoad As Boolean = True

  Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
    If e.Key = Key.Enter Then
      CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End If
  End Sub

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub prop_string_trim_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    If firstLoad Then
      txt_col_name.Text = CurrentObject.colNAme

      ' side is stored wrapped in double quotes, so "left" with its quotes maps to index 0,
      ' "right" to 1 and "both" to 2; any other value sets no index.
      If CurrentObject.side = Chr(34) & "left" & Chr(34) Then
        cb_side.SelectedIndex = 0
      ElseIf CurrentObject.side = Chr(34) & "right" & Chr(34) Then
        cb_side.SelectedIndex = 1
      ElseIf CurrentObject.side = Chr(34) & "both" & Chr(34) Then
        cb_side.SelectedIndex = 2
      End If

      Dim res As New List(Of String)
      Dim index As Integer = 0
      index = CurrentObject.parent.Objects.IndexOf(CurrentObject)
      If index > 0 Then
        Dim pos As Integer

        ' Walks backwards from the step just above this one and stops at the first step that is
        ' enabled and has at least one final column; for example, at index 3 it checks 2, then 1,
        ' then 0.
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
        ' A stored column that the earlier step no longer offers is cleared rather than kept.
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

  Private Sub cb_side_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
    If firstLoad = False Then
      ' Writes the same quote-wrapped form that loading expects, so index 1 stores "right"
      ' including its quotes.
      If cb_side.SelectedIndex = 0 Then
        CurrentObject.side = Chr(34) & "left" & Chr(34)
      ElseIf cb_side.SelectedIndex = 1 Then
        CurrentObject.side = Chr(34) & "right" & Chr(34)
      ElseIf cb_side.SelectedIndex = 2 Then
        CurrentObject.side = Chr(34) & "both" & Chr(34)
      End If
    End If
  End Sub

End Class
