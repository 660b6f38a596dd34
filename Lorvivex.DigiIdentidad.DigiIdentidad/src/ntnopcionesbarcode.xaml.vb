Public Class ntnOpcionesBarcode
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Created once per control instance and used both for the initial check and for activation
    ''' requests.
    ''' </summary>
    Private Property z As New Lorvivex.DigiIdentidad.Core.ntnIdentidad

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        SetPanel()

    End Sub

    Private Sub SetPanel()
        ' The licence is checked only once, at construction. After that, the panels change only
        ' through the activation button.
        Dim TengoLicencia As Boolean = z.Configuracion.ComprobarPermisoLecturaCodigosBarras
        SetVisibilitypanels(TengoLicencia)
    End Sub

    Private Sub cmdLaunchActivation_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' The returned value decides which panel is shown. A False result leaves the not-licensed
        ' panel visible.
        Dim TengoLicencia As Boolean = z.Configuracion.SolicitarLicenciaLecturaCodigosBarras
        SetVisibilitypanels(TengoLicencia)
    End Sub

    ''' <summary>
    ''' Establece la visibilidad de los paneles en funcion del parametro de entrada
    ''' </summary>
    ''' <param name="Estado">Boleano: True si ya se dispone de licencia</param>
    Private Sub SetVisibilitypanels(ByVal Estado As Boolean)
        ' Both panels share the same Grid cell, so exactly one of them must be visible at a time.
        If Estado Then
            'Mostramos panel de ralizar lectura
            Me.PanelNoTengoLicencia.Visibility = Windows.Visibility.Collapsed
            Me.PanelTengoLicencia.Visibility = Windows.Visibility.Visible
        Else
            Me.PanelNoTengoLicencia.Visibility = Windows.Visibility.Visible
            Me.PanelTengoLicencia.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub


End Class
