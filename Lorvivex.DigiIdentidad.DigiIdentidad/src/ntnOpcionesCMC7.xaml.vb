' Switches between two panels according to the CMC7 reading permission: at construction it checks
' the current permission, and the activation button requests a licence, with both results feeding
' the same panel switch. Dragging the title bar moves the host window.
Imports System.Windows
Imports Lorvivex.DigiIdentidad.Core

Public Class ntnOpcionesCMC7

  Private Property Identidad As New ntnIdentidad

  Public Sub New()

    ' Llamada necesaria para el diseñador.
    InitializeComponent()

    ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    SetPanel()

  End Sub

  Private Sub SetPanel()

    Dim PermisoObtenido = Identidad.Configuracion.ComprobarPermisoLecturaCMC7

    SetVisibilitypanels(PermisoObtenido)

  End Sub

  Private Sub cmdLaunchActivation_Click(sender As Object, e As RoutedEventArgs)

    Dim PermisoObtenido = Identidad.Configuracion.SolicitarLicenciaLecturaCMC7

    SetVisibilitypanels(PermisoObtenido)

  End Sub

  Private Sub SetVisibilitypanels(Estado As Boolean)

    ' After this runs exactly one of the two panels is visible, so the view always matches the
    ' last permission result.
    If Estado Then
      PanelNoTengoLicencia.Visibility = Windows.Visibility.Collapsed
      PanelTengoLicencia.Visibility = Windows.Visibility.Visible
    Else
      PanelNoTengoLicencia.Visibility = Windows.Visibility.Visible
      PanelTengoLicencia.Visibility = Windows.Visibility.Collapsed
    End If

  End Sub

  Private Sub pnlTitulo_MouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)

    Dim win = Windows.Window.GetWindow(Me)
    ' DragMove needs the left mouse button to be down, which this handler's event guarantees.
    win.DragMove()

  End Sub

  Private Sub pnlTitulo_MouseEnter(sender As Object, e As Input.MouseEventArgs)
  End Sub

  Private Sub pnlTitulo_MouseLeave(sender As Object, e As Input.MouseEventArgs)
  End Sub

End Class
