' Defines the palette list entry type and two event handlers for a colour scale property panel.
' Itm pairs a name with four colours and turns each colour into a brush when read. Pressing Enter
' in txt_palette starts the plot run on the main window. Choosing an entry copies its name into
' the edited object's palette, but only once the shared firstLoad flag has been cleared.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports Xceed.Wpf.AvalonDock.Controls

Partial Public Class prop_scale_colour_canva
    Inherits UserControl

    ''' <summary>
    ''' One palette entry: a display name plus four colours, exposed as brushes for binding.
    ''' </summary>
    Class Itm

        Private m_C1 As Windows.Media.Color
        Private m_C2 As Windows.Media.Color
        Private m_C3 As Windows.Media.Color
        Private m_C4 As Windows.Media.Color
        Private m_Name As String

        ''' <summary>
        ''' Each read builds a new SolidColorBrush from the stored colour, so no two reads return
        ''' the same brush instance.
        ''' </summary>
        Public ReadOnly Property C1 As Windows.Media.SolidColorBrush
            Get
                Return New Windows.Media.SolidColorBrush(m_C1)
            End Get

        End Property

        Public ReadOnly Property C2 As Windows.Media.SolidColorBrush
            Get
                Return New Windows.Media.SolidColorBrush(m_C2)
            End Get

        End Property

        Public ReadOnly Property C3 As Windows.Media.SolidColorBrush
            Get
                Return New Windows.Media.SolidColorBrush(m_C3)
            End Get

        End Property

        Public ReadOnly Property C4 As Windows.Media.SolidColorBrush
            Get
                Return New Windows.Media.SolidColorBrush(m_C4)
            End Get

        End Property

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property


        Public Sub New(ByVal Name As String, C1 As Windows.Media.Color, C2 As Windows.Media.Color, C3 As Windows.Media.Color, C4 As Windows.Media.Color)

            m_Name = Name

            m_C1 = C1
            m_C2 = C2
            m_C3 = C3
            m_C4 = C4

        End Sub

    End Class

    ''' <summary>
    ''' Enter starts a plot run by calling the main window's run-button handler directly, with
    ''' Nothing for sender and event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs) Handles txt_palette.KeyUp
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_palette_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles txt_palette.SelectionChanged
        Dim selectedItem As Itm = CType(txt_palette.SelectedItem, Itm)
        ' While firstLoad is still True, a selection made during setup does not overwrite the
        ' palette already stored on CurrentObject.
        If firstLoad = False Then
            CurrentObject.palette = selectedItem.Name
        End If
    End Sub
End Class
