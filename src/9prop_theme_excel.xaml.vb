' Edits a theme_excel object: on first load the font family, base size and horizontal flag are
' copied into the controls. After that, each size edit or check-box toggle writes back to the
' object immediately. Enter in a text field runs the plot again through the main window.
Imports Norvetix.DataClass
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Partial Public Class prop_theme_excel
    Private _CurrentObject As theme_excel
    ''' <summary>
    ''' Cleared at the end of the Loaded handler; until then the write-back handlers ignore the
    ''' change events raised by filling the controls.
    ''' </summary>
    Private firstLoad As Boolean = True
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Property CurrentObject() As theme_excel
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As theme_excel)
            _CurrentObject = value
        End Set
    End Property


    Private Sub prop_theme_excel_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family
            txt_base_size.Text = CurrentObject.base_size
            ' Setting IsChecked here can raise Checked or Unchecked, which the still-True
            ' firstLoad flag turns into no-ops.
            If CurrentObject.horizontal Then chb_horizontal.IsChecked = True Else chb_horizontal.IsChecked = False
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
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
