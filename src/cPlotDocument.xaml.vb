' Shows one R-rendered plot inside a WPF panel. To do this, it builds an R script that runs
' Plot.RCode, opens a png device on a GUID-named temp file, draws the object chosen by Plot.Text,
' closes the device and prints a marker with the image ID, then passes the script to
' Functions.StreamInput. LoadPlot then reads that PNG into myGRD and deletes the file, or shows an
' error panel if loading fails. The panel size from Loaded and SizeChanged, and the resolution
' from settings or the menu, feed the png width, height and res. The menu and icon handlers move
' ActivePlot between documents, marked by a trailing "*" in the panel title.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Public Class cPlotDocument
    ''' <summary>
    ''' Late-bound, so any object works if it has RCode, Name, Text and label, plus IsSized,
    ''' Size_Width, Size_Heigth and SizeUnit when an IsSized property exists.
    ''' </summary>
    Public Plot As Object
    ''' <summary>
    ''' ImageID is a new GUID per render and FileName the temp PNG built from it; LoadPlot reads
    ''' FileName, so a render must set it first.
    ''' </summary>
    Public ImageID, FileName As String
    ''' <summary>
    ''' Only the first Loaded event takes the panel size and DPI setting, so a later Loaded event
    ''' does not overwrite a resolution chosen from the menu.
    ''' </summary>
    Private FirstLoad As Boolean = True
    Public px_w, px_h As Double
    ''' <summary>
    ''' Multiplies px_w and px_h before they reach R; nothing in this class changes it from 1.
    ''' </summary>
    Private ScallingFactor As Double = 1
    ''' <summary>
    ''' Passed to png() as res=; it starts at 96 and is replaced by the DPI setting on first load
    ''' and by the resolution menu.
    ''' </summary>
    Private Resolution As Integer = 96
    ''' <summary>
    ''' Late-bound; only its Title is used.
    ''' </summary>
    Public pnl 'AvalonDoc
    Private st As MediaPlayer

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Does nothing when Plot is Nothing, and any exception ends it silently, so no script is sent
    ''' and LoadPlot gets no new file.
    ''' </summary>
    Sub RenderPlot()
        Try
            If Not IsNothing(Plot) Then
                If Not IsNothing(pnl) Then pnl.Title = Plot.Name & "*"
                'Set image unique id to avoid read file error (release delayed)
                ImageID = Guid.NewGuid.ToString
                Dim T = Path.GetTempPath()
                Dim s As String = Path.Combine(T, "Norvetix")
                If Not Directory.Exists(s) Then Directory.CreateDirectory(s)
                'Render Plot
                Dim InputStr As String = vbCrLf
                FileName = Path.Combine(s, String.Concat(ImageID, ".png"))
                InputStr = Plot.RCode & vbCrLf
                'Sizebase
                Dim SizeBase As String = ""
                ' IsSized is looked up by reflection first because not every plot type has it;
                ' reading it directly would throw and the empty catch would skip the render.
                If Not IsNothing(Plot.GetType.GetProperty("IsSized")) Then
                    If Plot.IsSized = True Then
                        ' R needs "." as the decimal separator, while ToString follows the current
                        ' culture, so a width shown as 12,5 becomes width=12.5.
                        SizeBase = ", width=" & Plot.Size_Width.ToString.Replace(",", ".") & ",height=" & Plot.Size_Heigth.ToString.Replace(",", ".") & ",units = c(""" & Plot.SizeUnit & """)"
                    Else
                        ' Unsized plots take the panel size in pixels, e.g. a 640 by 480 panel
                        ' gives width=640,height=480,units = c("px").
                        SizeBase = ", width=" & (px_w * ScallingFactor).ToString.Replace(",", ".") & ",height=" & (px_h * ScallingFactor).ToString.Replace(",", ".") & ",units = c(""px"")"
                    End If
                Else
                    SizeBase = ", width=" & (px_w * ScallingFactor).ToString.Replace(",", ".") & ",height=" & (px_h * ScallingFactor).ToString.Replace(",", ".") & ",units = c(""px"")"
                End If
                'If plot image read cache is not cleared display doesn't refresh, ever read the LastCreatedPlot variable
                Functions.LastCreatedPlot = ""
                ' Backslashes become forward slashes because R treats "\" inside a string literal
                ' as an escape character.
                Dim InputPlot As String = "png(filename=""" & FileName.Replace("\", "/") & """" & SizeBase & ", res=" & Resolution & ")" & vbCrLf
                InputStr = String.Concat(InputStr, vbCrLf, InputPlot)
                ' Plot.Text picks the drawing statement. "Plot", "GridPanel" and "TextParagraph"
                ' use print(), while "Pairs" and "Annotation" use the bare name. "Table", "Image"
                ' and "Text" use a blank 10 by 10 qplot, stripped of lines and text, whose
                ' annotation_custom spans the whole area. Any other value adds no drawing
                ' statement.
                If Plot.Text = "Plot" Then
                    InputStr = InputStr & ("print(" & Plot.Name & ")" & vbCrLf)
                ElseIf Plot.Text = "Pairs" Then
                    InputStr = InputStr & Plot.Name & vbCrLf
                ElseIf Plot.Text = "Table" Then
                    InputStr = InputStr & "qplot(1: 10, 1:10, geom = ""blank"") + theme_void() + theme(line = element_blank(), text = element_blank()) +annotation_custom(grob =(" & Plot.Name & "))" & vbCrLf
                ElseIf Plot.Text = "Image" Then
                    InputStr = InputStr & "qplot(1: 10, 1:10, geom = ""blank"") + theme_void() + theme(line = element_blank(), text = element_blank()) +annotation_custom(" & Plot.Name & ", xmin=0, xmax=10,ymin=0,ymax=10)" & vbCrLf
                ElseIf Plot.Text = "Text" Then
                    ' An empty label stops the render before anything reaches R, though ImageID
                    ' and FileName have already changed.
                    If Plot.label = "" Then
                        MessageBox.Show("Set required label property.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Return
                    End If
                    InputStr = InputStr & "qplot(1: 10, 1:10, geom = ""blank"") + theme_void() + theme(line = element_blank(), text = element_blank()) +annotation_custom(" & Plot.Name & ", xmin=0, xmax=10,ymin=0,ymax=10)" & vbCrLf
                ElseIf Plot.Text = "GridPanel" Then
                    InputStr = InputStr & ("print(" & Plot.Name & ")" & vbCrLf)
                ElseIf Plot.Text = "TextParagraph" Then
                    InputStr = InputStr & ("print(" & Plot.Name & ")" & vbCrLf)
                ElseIf Plot.Text = "Annotation" Then
                    InputStr = InputStr & (Plot.Name & vbCrLf)
                End If
                ' dev.off() closes the png device and writes the file; the marker printed after it
                ' carries ImageID, so it appears in R output only once the image is complete.
                InputStr += "dev.off()" & vbCrLf
                InputStr += "print(""Norvetix:PLT:OK:" & ImageID & """)"
                Functions.StreamInput(InputStr)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cPlotDocument_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
    End Sub

    Private Sub cPlotDocument_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            If FirstLoad = True Then
                FirstLoad = False
                px_w = Me.ActualWidth
                px_h = Me.ActualHeight
                ' If reading settings fails, Resolution stays 96 and FirstLoad is already false,
                ' so it is not retried.
                Resolution = My.Application.Norvetix_settings.DPI
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the size current for the next render; the image already shown is not re-rendered here.
    ''' </summary>
    Private Sub cPlotDocument_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        px_w = Me.ActualWidth
        px_h = Me.ActualHeight
    End Sub

    Sub LoadPlot()

        ' Dispatcher.Invoke lets this be called from a thread other than the UI thread, which
        ' alone may change myGRD and the cursor.
        Dispatcher.Invoke(Sub()

                              Try
                                  myGRD.Children.Clear()

                                  Dim bitmap As New BitmapImage()
                                  bitmap.BeginInit()
                                  ' OnLoad reads the whole file during EndInit and releases it,
                                  ' which is what lets File.Delete below remove the file while the
                                  ' image stays on screen.
                                  bitmap.CacheOption = BitmapCacheOption.OnLoad
                                  bitmap.UriSource = New Uri(FileName, UriKind.Absolute)
                                  bitmap.EndInit()
                                  Dim img As ImageSource = bitmap
                                  Dim NewImage As New System.Windows.Controls.Image
                                  NewImage.SnapsToDevicePixels = True
                                  NewImage.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
                                  NewImage.VerticalAlignment = Windows.VerticalAlignment.Stretch


                                  ' A self-sized plot is shown at native size when it is smaller
                                  ' than the panel in both directions, e.g. a 400 by 300 image in
                                  ' an 800 by 600 panel. Otherwise, and for every unsized plot,
                                  ' Uniform scales it to fit while keeping its aspect ratio.
                                  If Not IsNothing(Plot.GetType.GetProperty("IsSized")) Then
                                      If Plot.IsSized Then
                                          If img.Width < px_w And img.Height < px_h Then
                                              NewImage.Stretch = Stretch.None
                                          Else
                                              NewImage.Stretch = Stretch.Uniform
                                          End If
                                      Else
                                          NewImage.Stretch = Stretch.Uniform
                                      End If
                                  Else
                                      NewImage.Stretch = Stretch.Uniform
                                  End If
                                  NewImage.Source = img
                                  myGRD.Children.Add(NewImage)

                                  ' Each render writes a new GUID-named file, so once loaded this
                                  ' one is no longer needed.
                                  File.Delete(FileName)
                                  If My.Application.Norvetix_settings.Sound_Plot Then
                                      ' The player is created on the first beep and reused, so the
                                      ' sound file is opened only once.
                                      If st Is Nothing Then
                                          st = New MediaPlayer
                                          st.Open(New System.Uri(Path.Combine(My.Application.Info.DirectoryPath, "beep-Dataset.wav")))
                                      End If
                                      ' Rewinding makes each finished plot replay the beep from
                                      ' the start, even if the previous play has not ended.
                                      st.Position = TimeSpan.Zero
                                      st.Play()
                                  End If
                                  Me.Cursor = Cursors.Arrow
                              Catch ex As Exception
                                  ' Any failure, such as a file R never wrote, leaves a grey panel
                                  ' with a faint message in place of the image.
                                  Me.Cursor = Cursors.Arrow

                                  'draw error image info
                                  Dim errBordBk As New Border
                                  errBordBk.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFEBEBEB"))
                                  errBordBk.Margin = New Thickness(25)
                                  Dim errInfo As New Label
                                  errInfo.Content = "... Plot Rendering Error ..."
                                  errInfo.VerticalAlignment = Windows.VerticalAlignment.Center
                                  errInfo.HorizontalAlignment = Windows.HorizontalAlignment.Center
                                  errInfo.Foreground = New SolidColorBrush(ColorConverter.ConvertFromString("#33000000"))
                                  errInfo.FontStretch = FontStretches.Expanded
                                  errInfo.FontWeight = FontWeights.ExtraBold
                                  errInfo.FontSize = 20
                                  errBordBk.Child = errInfo

                                  myGRD.Children.Add(errBordBk)

                              Finally
                                  Me.Cursor = Cursors.Arrow
                              End Try
                          End Sub)
    End Sub


    'Menu Options
    '************

    Private Sub mnu_Refresh_Click()
        ' Builds the same script as RenderPlot, with three differences: it first makes this
        ' document active, it shows a wait cursor that LoadPlot resets, and it draws "Plot"
        ' objects with plot() instead of print().
        Try
            If IsNothing(Plot) Then Exit Sub
            MenuItem_Click(Nothing, Nothing)
            Me.Cursor = Cursors.Wait
            ImageID = Guid.NewGuid.ToString
            Dim T = Path.GetTempPath()
            Dim s As String = Path.Combine(T, "Norvetix")
            If Not Directory.Exists(s) Then Directory.CreateDirectory(s)
            FileName = Path.Combine(s, String.Concat(ImageID, ".png"))
            Dim InputStr As String = vbCrLf
            InputStr = Plot.RCode & vbCrLf

            Dim SizeBase As String = ""
            If Not IsNothing(Plot.GetType.GetProperty("IsSized")) Then
                If Plot.IsSized = True Then
                    SizeBase = ", width=" & Plot.Size_Width.ToString.Replace(",", ".") & ",height=" & Plot.Size_Heigth.ToString.Replace(",", ".") & ",units = c(""" & Plot.SizeUnit & """)"
                Else
                    SizeBase = ", width=" & (px_w * ScallingFactor).ToString.Replace(",", ".") & ",height=" & (px_h * ScallingFactor).ToString.Replace(",", ".") & ",units = c(""px"")"
                End If
            Else
                SizeBase = ", width=" & (px_w * ScallingFactor).ToString.Replace(",", ".") & ",height=" & (px_h * ScallingFactor).ToString.Replace(",", ".") & ",units = c(""px"")"
            End If
            'If plot image read cache is not cleared display doesn't refresh, ever read the LastCreatedPlot variable
            Functions.LastCreatedPlot = ""
            Dim InputPlot As String = "png(filename=""" & FileName.Replace("\", "/") & """" & SizeBase & ", res=" & Resolution & ")" & vbCrLf
            InputStr = String.Concat(InputStr, InputPlot)
            If Plot.Text = "Plot" Then
                InputStr = InputStr & ("plot(" & Plot.Name & ")" & vbCrLf)
            ElseIf Plot.Text = "Table" Then
                InputStr = InputStr & "qplot(1: 10, 1:10, geom = ""blank"") + theme_void() + theme(line = element_blank(), text = element_blank()) +annotation_custom(grob =(" & Plot.Name & "))" & vbCrLf
            ElseIf Plot.Text = "Image" Then
                InputStr = InputStr & "qplot(1: 10, 1:10, geom = ""blank"") + theme_void() + theme(line = element_blank(), text = element_blank()) +annotation_custom(" & Plot.Name & ", xmin=0, xmax=10,ymin=0,ymax=10)" & vbCrLf
            ElseIf Plot.Text = "Text" Then
                If Plot.label = "" Then
                    ' The cursor is restored here because no LoadPlot follows a refused render.
                    Me.Cursor = Cursors.Arrow
                    MessageBox.Show("Set required label property.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    Return
                End If
                InputStr = InputStr & "qplot(1: 10, 1:10, geom = ""blank"") + theme_void() + theme(line = element_blank(), text = element_blank()) +annotation_custom(" & Plot.Name & ", xmin=0, xmax=10,ymin=0,ymax=10)" & vbCrLf
            ElseIf Plot.Text = "Pairs" Or Plot.Text = "Annotation" Then
                InputStr = InputStr & Plot.Name & vbCrLf
            ElseIf Plot.Text = "GridPanel" Or Plot.Text = "TextParagraph" Then
                InputStr = InputStr & ("print(" & Plot.Name & ")" & vbCrLf)
            End If
            InputStr += "dev.off()" & vbCrLf
            InputStr += "print(""Norvetix:PLT:OK:" & ImageID & """)"

            Functions.StreamInput(InputStr)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' TryParse leaves Val at 0 for empty, cancelled or non-numeric input. So only a positive value
    ''' that differs from the current one, e.g. 150 when it is 96, changes Resolution and
    ''' re-renders.
    ''' </summary>
    Private Sub mnu_SetResolution_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim Cval As Integer = Resolution
            Dim Val As Integer = 0
            Integer.TryParse(InputBox("Scale resolution display.", "Resolution", Cval), Val)
            If Val > 0 And Val <> Cval Then
                Resolution = Val
                mnu_Refresh_Click()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes this document the single ActivePlot. The previous one loses its trailing "*" and shows
    ''' img_state again; this one shows img_state2 and gains the "*". If it was already active, the
    ''' star is removed and re-added, so only one remains.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try

            If Not IsNothing(ActivePlot) Then

                If ActivePlot.pnl.Title.ToString.EndsWith("*") Then
                    ActivePlot.pnl.Title = ActivePlot.pnl.Title.ToString.Substring(0, ActivePlot.pnl.Title.ToString.Length - 1)
                End If

                ActivePlot.img_state.Visibility = Visibility.Collapsed
                ActivePlot.img_state2.Visibility = Visibility.Visible
            End If
            ActivePlot = Me
            img_state.Visibility = Visibility.Collapsed
            img_state2.Visibility = Visibility.Visible

            If Not pnl.Title.ToString.EndsWith("*") Then
                pnl.Title = pnl.Title & "*"
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears ActivePlot, restoring the inactive icon and a star-free title on both the former
    ''' active document and this one.
    ''' </summary>
    Private Sub MenuItem_Click_1(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            If Not IsNothing(ActivePlot) Then

                If ActivePlot.pnl.Title.ToString.EndsWith("*") Then
                    ActivePlot.pnl.Title = ActivePlot.pnl.Title.ToString.Substring(0, ActivePlot.pnl.Title.ToString.Length - 1)
                End If

                ActivePlot.img_state.Visibility = Visibility.Visible
                ActivePlot.img_state2.Visibility = Visibility.Collapsed
            End If
            If pnl.Title.ToString.EndsWith("*") Then
                pnl.Title = pnl.Title.ToString.Substring(0, pnl.Title.ToString.Length - 1)
            End If
            ActivePlot = Nothing
            img_state.Visibility = Visibility.Visible
            img_state2.Visibility = Visibility.Collapsed
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Acts as a toggle. With no active plot, this document becomes active. Otherwise the current
    ''' active plot, which may be another document, is cleared, and this one is not activated.
    ''' </summary>
    Private Sub Image_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        If IsNothing(ActivePlot) Then
            MenuItem_Click(Nothing, Nothing)
            Return
        End If
        MenuItem_Click_1(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The state icons stay faint at 0.25 opacity and become fully opaque only while hovered.
    ''' </summary>
    Private Sub img_state_MouseEnter(sender As Object, e As MouseEventArgs)
        img_state.Opacity = 1
    End Sub

    Private Sub img_state_MouseLeave(sender As Object, e As MouseEventArgs)
        img_state.Opacity = 0.25
    End Sub

    Private Sub img_state2_MouseEnter(sender As Object, e As MouseEventArgs)
        img_state2.Opacity = 1
    End Sub

    Private Sub img_state2_MouseLeave(sender As Object, e As MouseEventArgs)
        img_state2.Opacity = 0.25
    End Sub

End Class
