' Positions a WPF window on the monitor it overlaps most.
Imports System.Windows
Imports System.Windows.Media
Imports System.Drawing
Imports System.Windows.Forms

Class UtilidadesPantalla
    Private dpiX As Double
    Private dpiY As Double
    Private win As Window

    ''' <summary>
    ''' DPI is read from the application's main window, not from win. If that window has no
    ''' presentation source yet, dpiX and dpiY stay 0.
    ''' </summary>
    Sub New(win As Window)
        DPI()
        Me.win = win
    End Sub

    Public Function ObtenerPantallaActual() As Screen
        Return Screen.FromRectangle(New Rectangle(Me.win.Left, Me.win.Top, Me.win.Width, Me.win.Height))
    End Function

    ''' <summary>
    ''' Centres using the full screen size, offset by the working-area origin. On a 1920 by 1080
    ''' screen with its working area at 0,0, an 800 by 600 window gets Left 560 and Top 240.
    ''' </summary>
    Public Sub CenterWindowOnScreen()

        Dim screen As Screen = ObtenerPantallaActual()
        Dim screenWidth As Integer = screen.Bounds.Width
        Dim screenHeight As Integer = screen.Bounds.Height
        Dim windowWidth As Double = Me.win.Width
        Dim windowHeight As Double = Me.win.Height
        Me.win.Left = ((screenWidth / 2) _
                    - (windowWidth / 2)) _
                    + screen.WorkingArea.X
        Me.win.Top = ((screenHeight / 2) _
                    - (windowHeight / 2)) _
                    + screen.WorkingArea.Y
    End Sub

    Private Sub DPI()

        Dim source As PresentationSource = PresentationSource.FromVisual(System.Windows.Application.Current.MainWindow)

        If Not IsNothing(source) Then
            Me.dpiX = 96.0 * source.CompositionTarget.TransformToDevice.M11
            Me.dpiY = 96.0 * source.CompositionTarget.TransformToDevice.M22
        End If

    End Sub
End Class
