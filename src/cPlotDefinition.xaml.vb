' A WPF user control that records which single item is being edited (a plot, table, image, text,
' pairs, text paragraph, grid layout, annotation or processed data set) and refreshes its panel
' for it. LoadPlot reads the item's Text tag, stores the item in the matching field and sets the
' other eight fields to Nothing, so after a recognized tag exactly one selection field holds a
' value. ClearPanel sets all nine fields to Nothing. Both methods call RefreshPanel only after the
' fields are assigned.
Imports System.Windows.Markup
Imports System.Windows.Controls.DataVisualization.Charting
Imports DataClass
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Events
Imports unvell.ReoGrid.CellTypes
Imports DataProcClass
''' <summary>
''' Логика взаимодействия для cPlotDefinition.xaml
''' </summary>
Partial Public Class cPlotDefinition
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' These nine fields are public selection slots, and within this class only ClearPanel and
    ''' LoadPlot assign them. Each successful LoadPlot call with a known tag leaves at most one of
    ''' them non-Nothing.
    ''' </summary>
    Public CurrentPlot As Plot
    Public CurrentTable As DataClass.Table
    Public CurrentImage As _Image
    Public CurrentText As _Text
    Public CurrentPairs As _Pairs
    Public CurrentTextParagraph As _TextParagraph
    Public currentGridPanel As _grid_layout
    Public currentAnnotation As _Annotation
    ''' <summary>
    ''' This is the only selection typed from DataProcClass; the other eight come from DataClass.
    ''' </summary>
    Public currentDataSet As DataProcClass.DataSet2

    ''' <summary>
    ''' InitializeComponent loads the control's XAML and must run before any element named in that
    ''' markup is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Sets every selection field to Nothing before refreshing, so the panel is redrawn with no
    ''' item chosen.
    ''' </summary>
    Public Sub ClearPanel()
        CurrentPlot = Nothing
        CurrentTable = Nothing
        CurrentImage = Nothing
        CurrentText = Nothing
        CurrentPairs = Nothing
        currentAnnotation = Nothing
        currentGridPanel = Nothing
        CurrentTextParagraph = Nothing
        currentDataSet = Nothing
        RefreshPanel()
    End Sub

    ''' <summary>
    ''' Plot is typed Object so any selectable item can be passed, and its Text property is read by
    ''' late binding to choose the target field. For example, an item whose Text is "Image" is cast
    ''' to DataClass._Image and stored in CurrentImage, while the other eight fields become Nothing.
    ''' </summary>
    Public Sub LoadPlot(ByVal Plot As Object)
        Try
            ' A Nothing argument, or a Text value that matches none of the nine tags, leaves all
            ' fields as they were, and RefreshPanel still runs afterwards.
            If Not IsNothing(Plot) Then
                If Plot.Text = "Plot" Then
                    ' CType throws InvalidCastException if the object does not match the type its
                    ' tag names, and the Catch block ends the call without running RefreshPanel.
                    ' Here the cast runs before any field is cleared, so a failed cast leaves all
                    ' selections unchanged. In the later branches, the fields listed above the
                    ' cast are already Nothing when it fails.
                    CurrentPlot = CType(Plot, DataClass.Plot)
                    CurrentTable = Nothing
                    CurrentImage = Nothing
                    CurrentText = Nothing
                    CurrentPairs = Nothing
                    currentAnnotation = Nothing
                    currentGridPanel = Nothing
                    CurrentTextParagraph = Nothing
                    currentDataSet = Nothing
                ElseIf Plot.Text = "Table" Then
                    CurrentPlot = Nothing
                    CurrentTable = CType(Plot, DataClass.Table)
                    CurrentImage = Nothing
                    CurrentText = Nothing
                    CurrentPairs = Nothing
                    currentAnnotation = Nothing
                    currentGridPanel = Nothing
                    CurrentTextParagraph = Nothing
                    currentDataSet = Nothing
                ElseIf Plot.Text = "Image" Then
                    CurrentPlot = Nothing
                    CurrentTable = Nothing
                    CurrentImage = CType(Plot, DataClass._Image)
                    CurrentText = Nothing
                    CurrentPairs = Nothing
                    currentAnnotation = Nothing
                    currentGridPanel = Nothing
                    CurrentTextParagraph = Nothing
                    currentDataSet = Nothing
                ElseIf Plot.Text = "Text" Then
                    CurrentPlot = Nothing
                    CurrentTable = Nothing
                    CurrentImage = Nothing
                    CurrentText = CType(Plot, DataClass._Text)
                    CurrentPairs = Nothing
                    currentAnnotation = Nothing
                    currentGridPanel = Nothing
                    CurrentTextParagraph = Nothing
                    currentDataSet = Nothing
                ElseIf Plot.Text = "Pairs" Then
                    CurrentPlot = Nothing
                    CurrentTable = Nothing
                    CurrentImage = Nothing
                    CurrentText = Nothing
                    CurrentPairs = CType(Plot, DataClass._Pairs)
                    currentAnnotation = Nothing
                    currentGridPanel = Nothing
                    CurrentTextParagraph = Nothing
                    currentDataSet = Nothing
                ElseIf Plot.Text = "TextParagraph" Then
                    CurrentPlot = Nothing
                    CurrentTable = Nothing
                    CurrentImage = Nothing
                    CurrentText = Nothing
                    CurrentPairs = Nothing
                    currentAnnotation = Nothing
                    currentGridPanel = Nothing
                    CurrentTextParagraph = CType(Plot, DataClass._TextParagraph)
                    currentDataSet = Nothing
                ElseIf Plot.Text = "GridPanel" Then
                    CurrentPlot = Nothing
                    CurrentTable = Nothing
                    CurrentImage = Nothing
                    CurrentText = Nothing
                    CurrentPairs = Nothing
                    currentAnnotation = Nothing
                    currentGridPanel = CType(Plot, DataClass._grid_layout)
                    CurrentTextParagraph = Nothing
                    currentDataSet = Nothing
                ElseIf Plot.Text = "Annotation" Then
                    CurrentPlot = Nothing
                    CurrentTable = Nothing
                    CurrentImage = Nothing
                    CurrentText = Nothing
                    CurrentPairs = Nothing
                    currentAnnotation = CType(Plot, DataClass._Annotation)
                    currentGridPanel = Nothing
                    CurrentTextParagraph = Nothing
                    currentDataSet = Nothing
                ElseIf Plot.Text = "DataSet" Then
                    CurrentPlot = Nothing
                    CurrentTable = Nothing
                    CurrentImage = Nothing
                    CurrentText = Nothing
                    CurrentPairs = Nothing
                    currentAnnotation = Nothing
                    currentGridPanel = Nothing
                    CurrentTextParagraph = Nothing
                    currentDataSet = CType(Plot, DataProcClass.DataSet2)
                End If
            End If
            ' This line is reached for Nothing input, unknown tags and every successful
            ' assignment. An exception raised by the tag read, a cast or RefreshPanel itself is
            ' caught below and not rethrown.
            RefreshPanel()
        Catch ex As Exception

        End Try
    End Sub

End Class
