' Binds a property panel to one theme_economist object. On first load it copies the object's font
' family, base size and three flags into the controls. After that, each edit of the size box or a
' check box writes straight back to that same object. The firstLoad flag sets this order, because
' filling the controls raises their own change events. Pressing Enter in a text field reruns the
' plot from the main window.
Imports Norvetix.DataClass
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class prop_theme_economist
    Private _CurrentObject As theme_economist
    ''' <summary>
    ''' Stays True until the Loaded handler has filled every control; the change handlers test it so
    ''' that values echoed during that fill are not written back.
    ''' </summary>
    Private firstLoad As Boolean = True
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Property CurrentObject() As theme_economist
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As theme_economist)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' CurrentObject must be assigned before this runs. Loaded can fire again when the panel
    ''' re-enters the visual tree, so the flag lets only the first load copy values in and later
    ''' loads keep the user's edits.
    ''' </summary>
    Private Sub prop_theme_economist_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family
            txt_base_size.Text = CurrentObject.base_size
            If CurrentObject.horizontal Then chb_horizontal.IsChecked = True Else chb_horizontal.IsChecked = False
            If CurrentObject.dkpanel Then chb_dkpanel.IsChecked = True Else chb_dkpanel.IsChecked = False
            If CurrentObject.stata Then chb_stata.IsChecked = True Else chb_stata.IsChecked = False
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
    Private Sub chb_dkpanel_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.dkpanel = True
        End If
    End Sub
    Private Sub chb_dkpanel_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.dkpanel = False
        End If
    End Sub
    Private Sub chb_stata_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.stata = True
        End If
    End Sub
    Private Sub chb_stata_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.stata = False
        End If
    End Sub
End Class
