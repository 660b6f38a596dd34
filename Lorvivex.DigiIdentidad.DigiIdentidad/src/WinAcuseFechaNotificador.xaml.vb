''' <summary>
''' Asks the user for a site, a notifier and up to two dates, notification and scan, and exposes
''' them through the Seleccionada/Seleccionado properties once Aceptar succeeds. On construction
''' both dates default to today, the sites come from AcuseReciboHelper with the first one selected,
''' and each change of the site text reloads the notifier list. Callers adjust the dialog with the
''' Set*, Deshabilitar* and Disable* methods between construction and showing it, and read the
''' properties only when DialogResult is True.
''' </summary>
Public Class WinAcuseFechaNotificador
    Public Property SedeSeleccionada As String
    Public Property FechaNotificacionSeleccionada As Date?
    Public Property FechaEscaneoSeleccionada As Date?
    Public Property NotificadorSeleccionado As String
    Private _acuseReciboHelper As New AcuseReciboHelper
    Public Sub New()
        InitializeComponent()
        InitialState()
    End Sub
    Private Sub BtnAceptar_Click(sender As Object, e As RoutedEventArgs)
        ' An empty site or notifier, or a visible date that is empty or does not parse, leaves the
        ' dialog open without any message. The empty Catch silences exceptions in the same way.
        Try
            If String.IsNullOrEmpty(cmbSedes.Text) Then Exit Sub
            If String.IsNullOrEmpty(cmbNotificadores.Text) Then Exit Sub
            ' A collapsed date field is skipped, so its property keeps its earlier value, for
            ' example Nothing after DeshabilitarFecha.
            If Me.FechaNotificacion.Visibility = Windows.Visibility.Visible Then
                Dim dateAux As Date = Nothing
                If String.IsNullOrEmpty(FechaNotificacion.Text) OrElse Not Date.TryParse(FechaNotificacion.Text, dateAux) Then
                    Exit Sub
                Else
                    FechaNotificacionSeleccionada = dateAux
                End If
            End If
            If Me.FechaEscaneo.Visibility = Windows.Visibility.Visible Then
                Dim dateAux As Date = Nothing
                If String.IsNullOrEmpty(FechaEscaneo.Text) OrElse Not Date.TryParse(FechaEscaneo.Text, dateAux) Then
                    Exit Sub
                Else
                    FechaEscaneoSeleccionada = dateAux
                End If
            End If
            SedeSeleccionada = cmbSedes.Text
            NotificadorSeleccionado = cmbNotificadores.Text
            Me.DialogResult = True
            Close()
        Catch
        End Try
    End Sub
    Private Sub BtnCancelar_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
        Close()
    End Sub
    Private Sub StackPanel_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Me.DragMove()
    End Sub
    Private Sub StackPanel_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        Me.Cursor = System.Windows.Input.Cursors.SizeAll
    End Sub
    Private Sub StackPanel_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        Me.Cursor = System.Windows.Input.Cursors.Arrow
    End Sub
    Public Property SedesCargadas As List(Of String)
    Private Sub InitialState()
        ' Assigning a Date to Text converts it with the current culture, and TryParse later reads
        ' it back the same way.
        FechaNotificacion.Text = Date.Now.Date
        FechaEscaneo.Text = Date.Now.Date
        SedesCargadas = _acuseReciboHelper.CargadorSedes.CargarSedes()
        cmbSedes.ItemsSource = SedesCargadas
        cmbSedes.Text = SedesCargadas.FirstOrDefault
    End Sub

    Private Sub cmbSedes_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim notificadores = _acuseReciboHelper.CargadorNotificadores.CargarNotificadoresPorNombreSede(cmbSedes.Text)
        cmbNotificadores.ItemsSource = notificadores
        ' The current notifier is kept only if the new site's list contains it. If the user
        ' switches to a site whose list lacks it, that list's first entry is selected instead.
        If String.IsNullOrEmpty(cmbNotificadores.Text) OrElse Not notificadores.Contains(cmbNotificadores.Text) Then cmbNotificadores.Text = notificadores.FirstOrDefault
    End Sub

    Public Sub SetNotificadorInicial(ByVal Notificador As String)
        cmbNotificadores.Text = Notificador
    End Sub
    Public Sub SetSedeInicial(ByVal sede As String)
        ' A site that is not in the loaded list is ignored, and the current selection stays.
        If Not IsNothing(SedesCargadas) AndAlso SedesCargadas.Contains(sede) Then
            cmbSedes.Text = SedesCargadas.FirstOrDefault(Function(f) f = sede)
        End If
    End Sub
    Public Sub SetFechaInicial(ByVal unaFecha As Date)
        FechaNotificacion.SelectedDate = unaFecha
    End Sub
    Public Sub SetFechaEscaneoInicial(ByVal unaFecha As Date)
        FechaEscaneo.SelectedDate = unaFecha
    End Sub
    Public Sub SetSedeNoEditable()
        cmbSedes.IsEditable = False
    End Sub
    Public Sub DeshabilitarFecha()
        FechaNotificacionLabel.Visibility = Windows.Visibility.Collapsed
        FechaNotificacion.Visibility = Windows.Visibility.Collapsed
        FechaNotificacionSeleccionada = Nothing
    End Sub
    Public Sub DeshabilitarNotificador()
        lblNotificador.Visibility = Windows.Visibility.Collapsed
        cmbNotificadores.Visibility = Windows.Visibility.Collapsed
        cmbNotificadores.Text = "Todos"
        NotificadorSeleccionado = "Todos"
    End Sub
    Public Sub DisableSeleccionNotificador()
        cmbNotificadores.IsEnabled = False
    End Sub
    Public Sub DisableSeleccionSede()
        cmbSedes.IsEnabled = False
    End Sub
    Public Sub DisableSeleccionFecha()
        FechaNotificacion.IsEnabled = False
    End Sub
End Class
