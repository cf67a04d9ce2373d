' Follows the same pattern for a theme_economist_white object, covering font family, base size,
' horizontal and gray_bg. Values are copied into the controls once, on first load, and every later
' edit writes directly back into the object. Enter in a text field reruns the plot through the
' main window.
Imports Norvetix.DataClass
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class prop_theme_economist_white
    Private _CurrentObject As theme_economist_white
    ''' <summary>
    ''' Guards every write-back handler, because setting IsChecked or Text during the first load can
    ''' raise Checked or TextChanged, and without the guard those echoes would be stored back.
    ''' </summary>
    Private firstLoad As Boolean = True
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Property CurrentObject() As theme_economist_white
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As theme_economist_white)
            _CurrentObject = value
        End Set
    End Property



    Private Sub prop_theme_economist_white_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family
            txt_base_size.Text = CurrentObject.base_size
            If CurrentObject.horizontal Then chb_horizontal.IsChecked = True Else chb_horizontal.IsChecked = False
            If CurrentObject.gray_bg Then chb_gray_bg.IsChecked = True Else chb_gray_bg.IsChecked = False
            firstLoad = False
        End If
    End Sub

    Private Sub chb_gray_bg_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.gray_bg = True
        End If
    End Sub
    Private Sub chb_gray_bg_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.gray_bg = False
        End If
    End Sub
    ''' <summary>
    ''' Calls the run-button handler of the main window's plot definition directly, passing Nothing
    ''' for both sender and event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The text is assigned as typed on each change, with no parsing or range check in this
    ''' handler.
    ''' </summary>
    Private Sub txt_base_size_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.base_size = txt_base_size.Text
        End If
    End Sub

    Private Sub chb_horizontal_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.horizontal = True
        End If
    End Sub
    Private Sub chb_horizontal_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.horizontal = False
        End If
    End Sub
End Class
