' Starts the WPF application: the constructor starts the timing log and cleans the spell-check
' dictionaries, then upgrades stored settings, sets the UI culture and shows the splash screen.
' ActualizarOpciones runs before InicializarCulture, so the culture is read from settings that are
' already upgraded. The dispatcher exception handler treats a dictionary-load failure by restoring
' that dictionary file, and otherwise shows each message in the exception chain.
Imports System.Windows
Imports System.Globalization
Imports Lorvivex.DigiIdentidad.Localization
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.DigiIdentidad.Core
Imports System.Windows.Threading
Imports WPFLocalizeExtension.Engine

Partial Public Class Application

#Region "Constructor"
    Public Sub New()
        MyBase.new()

        Chronometer.StartChrono()

        Chronometer.ElapsedTime("Comenzando...")

        CleanSpellCheckDiccionary.Clean()

        Me.ActualizarOpciones()

        Me.InicializarCulture()

        Chronometer.ElapsedTime("Constructor de la aplicación.")

        ' Show(False) turns off auto-close, so the splash stays up until something calls Close on
        ' it; it is kept in the shared ModSplashScreen.Splash for that.
        Dim splash = New SplashScreen("Images/SplashScreenV5.png")
        ModSplashScreen.Splash = splash

        splash.Show(False)

        ' Only exceptions raised on the UI dispatcher thread reach this handler.
        AddHandler DispatcherUnhandledException, AddressOf Application_DispatcherUnhandledException

        Chronometer.ElapsedTime("Terminado el contructor de la aplicación.")
    End Sub
#End Region

    Private Sub Application_DispatcherUnhandledException(ByVal sender As Object, ByVal e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs)

        Dim ex As Exception = e.Exception

        If TypeOf ex Is CargaDiccionarioException Then
            Dim cdex As CargaDiccionarioException = TryCast(ex, CargaDiccionarioException)

            ' The failing dictionary's path travels in the exception's Data under "Ruta"; a
            ' missing key makes Item return Nothing, and ToString then throws.
            Dim ruta As String = cdex.Data.Item("Ruta").ToString

            Dim restaurador As New RestauradorDeDiccionariosCorruptos(ruta, False)

            restaurador.Procesar()

        Else

            ' Walks the InnerException chain and shows one box per level, outermost first, so a
            ' wrapper with one inner exception gives two boxes.
            Do Until IsNothing(ex)

                MessageBox.Show(ex.Message)

                ex = ex.InnerException

            Loop

        End If

    End Sub

#Region "Metodos propios"
    ''' <summary>
    ''' Upgrade copies each settings group's values from the previous installed version, and Reload
    ''' then reads them back into memory. Clearing the flag and saving it means later starts skip
    ''' this until the flag reads True again.
    ''' </summary>
    Private Sub ActualizarOpciones()

        If My.Settings.ActualizarSettings Then
            My.Settings.Upgrade()
            My.Settings.Reload()

            OpcionesCarpetas.Default.Upgrade()
            OpcionesCarpetas.Default.Reload()

            OpcionesColores.Default.Upgrade()
            OpcionesColores.Default.Reload()

            OpcionesDiccionarios.Default.Upgrade()
            OpcionesDiccionarios.Default.Reload()

            OpcionesDigitalizacion.Default.Upgrade()
            OpcionesDigitalizacion.Default.Reload()

            OpcionesFormatoSalida.Default.Upgrade()
            OpcionesFormatoSalida.Default.Reload()

            OpcionesGeneral.Default.Upgrade()
            OpcionesGeneral.Default.Reload()

            OpcionesVentana.Default.Upgrade()
            OpcionesVentana.Default.Reload()

            My.Settings.ActualizarSettings = False

            My.Settings.Save()
        End If

    End Sub

    Private Sub InicializarCulture()
        Dim culture As String = OpcionesGeneral.Default.Culture
        ' With no stored culture, the system culture picks between the two supported languages:
        ' "es-MX" upper-cases to "ES-MX", contains "ES", and gives es-ES; "de-DE" gives en-GB. The
        ' choice is saved so later starts reuse it.
        If String.IsNullOrEmpty(culture) Then
            If Globalization.CultureInfo.CurrentCulture.ToString.ToUpper.Contains("ES") Then
                culture = "es-ES"
            Else
                culture = "en-GB"
            End If
            OpcionesGeneral.Default.Culture = culture
            OpcionesGeneral.Default.Save()
        End If

        Dim newCulture As CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture(culture)
        ' The culture's own DateTimeFormatInfo keeps its names and patterns. Only the short date is
        ' set to dd/MM/yyyy, e.g. 05/03/2024.
        Dim nfi As DateTimeFormatInfo = newCulture.DateTimeFormat
        nfi.ShortDatePattern = "dd/MM/yyyy"
        newCulture.DateTimeFormat = nfi

        ' The views' keys given without "assembly:dictionary:" ({lex:Loc Key}) are texts of the
        ' localization library's LocationSet.
        LocalizeDictionary.DefaultAssembly = "Lorvivex.DigiIdentidad.Localization"
        LocalizeDictionary.DefaultDictionary = "LocationSet"

        ' Setting InvariantCulture first makes the next assignment differ from the current value,
        ' even when newCulture matches the culture already set.
        LocalizeDictionary.Instance.Culture = Globalization.CultureInfo.InvariantCulture
        LocalizeDictionary.Instance.Culture = newCulture


        ' Keeps Configuracion's localization in step with the chosen culture. Only es-ES and en-GB
        ' are checked, and changes are saved only when the stored value does not already contain
        ' the matching code.
        Dim idiomaConfigLocalizacionIdioma As String = Configuracion.GetLocalizacion()
        If culture = "es-ES" And idiomaConfigLocalizacionIdioma.ToUpper.Contains("ES") = False Then
            Configuracion.SetLocalizacionEnCastellano()
            Configuracion.GuardarCambiosDeConfiguracion()
        End If

        If culture = "en-GB" And idiomaConfigLocalizacionIdioma.ToUpper.Contains("EN") = False Then
            Configuracion.SetLocalizacionEnIngles()
            Configuracion.GuardarCambiosDeConfiguracion()
        End If
    End Sub

#End Region

End Class
