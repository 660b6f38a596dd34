' Code-behind for a general options page that decides which option panels are shown and what
' values they hold. The constructor reads the identity-scanning permission and activation once.
' The Loaded handler combines that state with the acknowledgement-of-receipt setting to collapse
' or reveal panels. The mode checkbox later changes the same panels and state. Culture buttons
' apply a new UI culture and persist it.
Imports System.Globalization
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports DigiIdentidad.Integracion.NexoEscanIdentidad
Imports Lorvivex.DigiIdentidad.Localization
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports WPFLocalizeExtension.Engine

Partial Public Class ntnOpcionesGeneral

    Public Property TienePermisoEscanIdentidad As Boolean = False
    Public Property EstoyConfiguradoComoEscanIdentidad As Boolean = False

    Public Sub New()
        ' Llamada necesaria para diseñador.
        InitializeComponent()

        Dim estadoEscanIdentidad As New EstadoEscanIdentidad

        TienePermisoEscanIdentidad = estadoEscanIdentidad.TienePermiso
        ' Without permission the activation flag is forced to False, so later code only needs to
        ' test EstoyConfiguradoComoEscanIdentidad.
        If (Not TienePermisoEscanIdentidad) Then
            EstoyConfiguradoComoEscanIdentidad = False
        Else
            EstoyConfiguradoComoEscanIdentidad = estadoEscanIdentidad.EstaActivado
        End If

        AddHandler Loaded, AddressOf OnLoad
    End Sub

    Private Sub OnLoad()

        ' The view box takes 40% of the parent width, capped at 500. For example, a 1000-wide
        ' parent gives 400, and a 1500-wide parent gives 600, capped to 500. The parent must be a
        ' DockPanel or the cast throws.
        Dim maxViewBox As Double = DirectCast(Parent, DockPanel).ActualWidth * 0.4

        If maxViewBox > 500 Then
            maxViewBox = 500
        End If

        ViewBoxPrincipal.Width = maxViewBox

        ' Auto-processing is hidden only when neither mode is active. If only identity scanning is
        ' on, neither branch runs and the XAML visibility stays.
        If (Not EstoyConfiguradoComoEscanIdentidad) AndAlso FactoriaUserControls.GetntnOpcionesAcuseRecibo.CurrentConfig.AcuseReciboActivado = False Then
            InhabilitarPanelAutoProcesar()
        ElseIf FactoriaUserControls.GetntnOpcionesAcuseRecibo.CurrentConfig.AcuseReciboActivado Then
            PanelDeAutoProcesado.Visibility = Windows.Visibility.Visible
        End If

        ' The duplicates, auto-print and DNI viewer options only apply in identity-scanning mode,
        ' so they are collapsed and reset when it is off.
        If (Not EstoyConfiguradoComoEscanIdentidad) Then
            InhabilitarPanelDuplicados()

            InhabilitarPanelImprimirAutomaticamente()

            Me.InhabilitarPanelAbrirVisorDNI()
        End If

        If (Not TienePermisoEscanIdentidad) Then
            InhabilitarPanelModoEscanIdentidad()
        End If
    End Sub

    Private Sub btnCancelCambios_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' Any answer other than No reloads the saved settings, discarding unsaved edits.
        If MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxEstaUstedSeguro) +
                  vbCr +
                  LocalizeResources.GetString(ResourceKeys.ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxSeRestableceran), MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                  LocalizeResources.GetString(ResourceKeys.ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxDeseaContinuar)) <> MsgBoxResult.No Then
            OpcionesGeneral.Default.Reload()
        End If
    End Sub

    Private Sub btnCancelCambios_MouseEnter(sender As System.Object, e As System.Windows.Input.MouseEventArgs)
        lblCancelarCambios.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub btnCancelCambios_MouseLeave(sender As System.Object, e As System.Windows.Input.MouseEventArgs)
        lblCancelarCambios.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub ChangeCultureClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim ctrl As Control = DirectCast(sender, Control)

        Dim culture As String = TryCast(ctrl.Tag, String)

        ' A missing or empty Tag throws before any culture is changed.
        If String.IsNullOrEmpty(culture) Then Throw New Exception("El culture no es valido")

        changeCulture(ctrl.Tag)

        Dim localizacion = GetLocalizacion()

        ' The stored localization is rewritten only when it lacks the matching language code,
        ' compared case-insensitively. For example, choosing en-GB while it holds "es-ES" switches
        ' it to English.
        If culture = "es-ES" And Not localizacion.ToUpper.Contains("ES") Then
            SetLocalizacionEnCastellano()
            GuardarCambiosDeConfiguracion()
        End If

        If culture = "en-GB" And Not localizacion.ToUpper.Contains("EN") Then

            SetLocalizacionEnIngles()
            GuardarCambiosDeConfiguracion()
        End If

    End Sub

    Private Sub changeCulture(ByVal cultureName As String)
        Dim info = CultureInfo.CreateSpecificCulture(cultureName)
        Dim dfi As DateTimeFormatInfo = info.DateTimeFormat
        ' The DateTimeFormatInfo keeps the chosen culture's formats; only the short date is
        ' changed to dd/MM/yyyy.
        dfi.ShortDatePattern = "dd/MM/yyyy"
        info.DateTimeFormat = dfi
        ' Passing through InvariantCulture first makes the final assignment a change even when the
        ' same culture is picked again.
        LocalizeDictionary.Instance.Culture = CultureInfo.InvariantCulture
        LocalizeDictionary.Instance.Culture = info

        ' The culture name is saved on a background task, so the click does not wait for the
        ' settings write.
        Task.Factory.StartNew(Sub()
                                  OpcionesGeneral.Default.Culture = cultureName
                                  OpcionesGeneral.Default.Save()
                              End Sub)


    End Sub

    ''' <summary>
    ''' Each Inhabilitar helper collapses a panel and forces its control to a fixed value, so a
    ''' hidden option cannot keep a stale choice.
    ''' </summary>
    Private Sub InhabilitarPanelAutoProcesar()
        PanelDeAutoProcesado.Visibility = Windows.Visibility.Collapsed
        opcionNoAutoprocesar.IsChecked = True
    End Sub

    Private Sub InhabilitarPanelDuplicados()
        PanelDeDuplicados.Visibility = Windows.Visibility.Collapsed
        opcionDuplicados.IsChecked = True
    End Sub

    Private Sub InhabilitarPanelImprimirAutomaticamente()
        pnlImprimirAutomaticamente.Visibility = Windows.Visibility.Collapsed
        chklImprimirAutomaticamente.IsChecked = False
    End Sub

    Private Sub InhabilitarPanelAbrirVisorDNI()
        pnlAbrirVisorDNI.Visibility = Windows.Visibility.Collapsed
        chklAbrirVisorDNI.IsChecked = False
    End Sub

    Private Sub InhabilitarPanelModoEscanIdentidad()
        pnlModoEscanIdentidad.Visibility = Windows.Visibility.Collapsed
        chkModoEscanIdentidad.IsChecked = False
    End Sub

    Private Sub chkModoEscanIdentidad_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' IsChecked is a nullable Boolean, and Nothing takes the Else branch like unchecked.
        If chkModoEscanIdentidad.IsChecked Then
            ' The two modes exclude each other. Enabling identity scanning while acknowledgement
            ' of receipt is on unticks the box and exits, skipping the colour refresh.
            If FactoriaUserControls.GetntnOpcionesAcuseRecibo.CurrentConfig.AcuseReciboActivado = True Then
                MsgBox("Para activar el modo Nexo Escan Identidad debe desactivar previamente el modo Acuse de recibos",
                       MsgBoxStyle.Exclamation,
                       "No se puede activar el modo Nexo Escan Identidad")
                chkModoEscanIdentidad.IsChecked = False
                Exit Sub
            Else

                PanelDeAutoProcesado.Visibility = Windows.Visibility.Visible
                PanelDeDuplicados.Visibility = Windows.Visibility.Visible
                pnlImprimirAutomaticamente.Visibility = Windows.Visibility.Visible
                pnlAbrirVisorDNI.Visibility = Windows.Visibility.Visible

                ' Enabling the mode re-shows every dependent panel and sets the duplicates policy
                ' to "Renombrar".
                OpcionesGeneral.Default.Duplicados = "Renombrar"

                EstoyConfiguradoComoEscanIdentidad = True

            End If
        Else
            InhabilitarPanelDuplicados()
            InhabilitarPanelImprimirAutomaticamente()
            InhabilitarPanelAbrirVisorDNI()
            InhabilitarPanelAutoProcesar()
            EstoyConfiguradoComoEscanIdentidad = False
        End If

        ' Runs after both enabling and disabling, so the main window colour follows the new state.
        Main.SetNexoEscanColor()

    End Sub

End Class
