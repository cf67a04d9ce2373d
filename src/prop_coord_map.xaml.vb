' Mirrors the projection, orientation, x-limit and y-limit text of a coord_map object in four text
' boxes and writes edits back to it. On Loaded, the object's values are copied into the boxes
' once. After that, each TextChanged handler stores its box's text in the matching property. Menu
' items only set box text, so their presets reach the object through those same handlers. Pressing
' Enter asks the main window's plot definition to run the plot. CurrentObject must be assigned
' before the control loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Norvetix.DataClass

Public Class prop_coord_map
    ''' <summary>
    ''' Read in the Loaded handler without a null check, so a caller must set it before the control
    ''' is shown.
    ''' </summary>
    Public CurrentObject As coord_map
    ''' <summary>
    ''' Untyped flag, True until the first Loaded has filled the boxes; the TextChanged handlers
    ''' skip writing back while it is True.
    ''' </summary>
    Dim firstLoad = True

    ''' <summary>
    ''' Initializes a new instance of the <see cref="prop_coord_map"/> class.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Handles the <see cref="E:Loaded" /> event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
    Private Sub prop_coord_map_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Fenster wird geladen
        If firstLoad Then
            txt_projection.Text = CurrentObject.projection
            txt_orientation.Text = CurrentObject.orientation
            txt_xlim.Text = CurrentObject.xlim
            txt_ylim.Text = CurrentObject.ylim

            ' Cleared only after all four boxes are filled, so a later Loaded does not copy the
            ' object's values into the boxes again.
            firstLoad = False

        End If
    End Sub


    ''' <summary>
    ''' Handles the <see cref="E:KeyUp" /> event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="KeyEventArgs" /> instance containing the event data.</param>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Any other key is ignored, so typing only updates the object and Enter re-plots it.
        If e.Key = Key.Enter Then
            ' Assumes the application's main window is a MainWindow; the button handler is called
            ' directly with null sender and arguments, as if its button had been clicked.
            Dim progWin As MainWindow = My.Application.MainWindow
            progWin.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub txt_orientation_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (firstLoad = False) Then
            ' The text is stored exactly as typed, with no parsing or validation.
            CurrentObject.orientation = txt_orientation.Text
        End If

    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' This assignment raises txt_orientation_TextChanged, which copies the preset into
        ' CurrentObject.orientation once loading has finished.
        txt_orientation.Text = "c(0, 0, 0)"

    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The preset is stored as the literal string "1,100", not as numbers.
        txt_xlim.Text = "1,100"

    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_ylim.Text = "1,100"
    End Sub

    Private Sub txt_xlim_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (firstLoad = False) Then
            CurrentObject.xlim = txt_xlim.Text
        End If
    End Sub

    Private Sub txt_ylim_TextChanged(sender As Object, e As TextChangedEventArgs)

        If (firstLoad = False) Then
            CurrentObject.ylim = txt_ylim.Text
        End If
    End Sub

    Private Sub txt_projection_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (firstLoad = False) Then
            CurrentObject.projection = txt_projection.Text
        End If
    End Sub

    ''' <summary>
    ''' Handles every projection menu item, each of which carries the projection name in its Tag.
    ''' </summary>
    Private Sub MenuItem_Click_3(ByVal sender As Object, ByVal e As RoutedEventArgs)

        ' Tag is read through late binding on the untyped sender and compared as a string; a tag
        ' with no matching case leaves the projection text unchanged.
        Select Case sender.Tag

            Case "aitoff"
                ' Each doubled quote in the literal yields one quote character, so the box reads
                ' "aitoff" with the quotes included.
                txt_projection.Text = """aitoff"""

            Case "albers"
                ' Projections that take parameters get them appended after the quoted name with
                ' zero values. For example, the albers tag produces "albers", lat0=0, lat1=0,
                ' which the TextChanged handler then stores unchanged in CurrentObject.projection.
                txt_projection.Text = """albers"", lat0=0, lat1=0"
            Case "azequalarea"
                txt_projection.Text = """azequalarea"""

            Case "azequidistant"
                txt_projection.Text = """azequidistant"""
            Case "bicentric"
                txt_projection.Text = """bicentric"", lon0=0"
            Case "bonne"
                txt_projection.Text = """bonne"", lat0=0"
            Case "conic"
                txt_projection.Text = """conic"", lat0=0"
            Case "cylequalarea"
                txt_projection.Text = """cylequalarea"", lat0=0"

            Case "cylindrical"
                txt_projection.Text = """cylindrical"""

            Case "eisenlohr"
                txt_projection.Text = """eisenlohr"""

            Case "elliptic"
                txt_projection.Text = """elliptic"", lon0=0"
            Case "fisheye"
                txt_projection.Text = """fisheye"", n=0"
            Case "gall"
                txt_projection.Text = """gall"", lat0=0"
            Case "gilbert"
                txt_projection.Text = """gilbert"""
            Case "globular"
                txt_projection.Text = """globular"""

            Case "gnomonic"
                txt_projection.Text = """gnomonic"""

            Case "guyou"
                txt_projection.Text = """guyou"""
            Case "harrison"
                txt_projection.Text = """harrison"", dist=0, angle=0"
            Case "hex"
                txt_projection.Text = """hex"""
            Case "homing"
                txt_projection.Text = """homing"", lat0=0"
            Case "lagrange"
                txt_projection.Text = """lagrange"""
            Case "lambert"
                txt_projection.Text = """lambert"", lat0=0, lat1=0"
            Case "laue"
                txt_projection.Text = """laue"""
            Case "lune"
                txt_projection.Text = """lune"", lat=0 ,angle=0"
            Case "mecca"
                txt_projection.Text = """mecca"", lat0=0"

            Case "mercator"
                txt_projection.Text = """mercator"""
            Case "mollweide"
                txt_projection.Text = """mollweide"""
            Case "newyorker"
                txt_projection.Text = """newyorker"", r=0"
            Case "orthographic"
                txt_projection.Text = """orthographic"""
            Case "perspective"
                txt_projection.Text = """perspective"", dist=0"
            Case "polyconic"
                txt_projection.Text = """polyconic"""
            Case "rectangular"
                txt_projection.Text = """rectangular"", lat0=0"
            Case "simpleconic"
                txt_projection.Text = """simpleconic"", lat0=0, lat1=0"
            Case "sinusoidal"
                txt_projection.Text = """sinusoidal"""

            Case "square"
                txt_projection.Text = """square"""

            Case "stereographic"
                txt_projection.Text = """stereographic"""
            Case "tetra"
                txt_projection.Text = """tetra"""
            Case "trapezoidal"
                txt_projection.Text = """trapezoidal"", lat0=0, lat1=0"
            Case "vandergrinten"
                txt_projection.Text = """vandergrinten"""
        End Select

    End Sub

End Class
