' Code-behind for an options panel that edits, saves and test-prints the hotel integration
' settings. At construction, the stored configuration is loaded into the view model by reusing the
' cancel handler, and that view model becomes the DataContext. Save and validate do not read the
' view model: they read the controls directly and build a ConfiguracionHotel that ControlHoteles
' persists. The counter box is held to whole numbers from 0 to 999. The print buttons fill a
' placeholder dictionary from a fixed example identity and the saved configuration, then hand it
' to LOPD_Document to print.
Imports System.ComponentModel
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Hoteles
Imports Lorvivex.DigiIdentidad.LOPD

Public Class ntnOpcionesHoteles

    ''' <summary>
    ''' View model used as DataContext; it only receives stored values, in btnCancelCambios_Click.
    ''' </summary>
    Public VM As GestionHoteleraVM

    REM Controlador encargado de la gestión hotelera
    Private controlador As ControlHoteles = New ControlHoteles()

    REM Constructors
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Must be created before the next call, because btnCancelCambios_Click writes into VM and
        ' would fail on Nothing.
        VM = New GestionHoteleraVM()

        ' Loads stored settings into VM. When no configuration exists yet, VM keeps its own
        ' defaults.
        btnCancelCambios_Click(Me, Nothing)

        Me.DataContext = VM
    End Sub

    ''' <summary>
    ''' Returns False with the error message box when validation fails or when building or saving
    ''' the configuration throws, and True otherwise.
    ''' </summary>
    Public Function Save() As Boolean
        If validate() = False Then
            ErrorSavingMessage()
            Return False
        End If
        Try
            REM Controlador encargado de la gestión hotelera
            Dim controlador As ControlHoteles = New ControlHoteles()
            Dim configuracion As ConfiguracionHotel = New ConfiguracionHotel()

            If Activate.IsChecked Then

                configuracion.Activado = True
                configuracion.RutaArchivos = Ruta.Text
                configuracion.CodigoHotel = CodigoIdentificativo.Text
                ' The counter box normally holds 0 to 999 because of Contador_TextChanged, but any
                ' unparsable text still falls back to 0 here.
                If Not Int32.TryParse(Contador.Text, configuracion.Contador) Then
                    configuracion.Contador = 0
                End If
                configuracion.Municipio = Municipio.Text
                configuracion.Provincia = Provincia.Text
                configuracion.NombreHotel = NombreEstablecimiento.Text
                configuracion.ImprimirParteViajeros = chkImprimir.IsChecked
                ' Preview is kept only when printing is also on; for example, preview checked with
                ' printing unchecked stores False.
                configuracion.MostrarPrevisualizacionParteViajeros = (chkPreview.IsChecked = True And chkImprimir.IsChecked)
                configuracion.CIFEstablecimiento = CifEstablecimiento.Text
                configuracion.ImprimirPartePersonalizado = chkIncluirParrafoPersonalizado.IsChecked

                ' Printing plus the custom paragraph selects V2 and printing alone selects
                ' V1. With printing off, the version keeps the default of a new
                ' ConfiguracionHotel.
                If configuracion.ImprimirParteViajeros And configuracion.ImprimirPartePersonalizado Then
                    configuracion.GestionHoteleraVersion = GestionHoteleraVersionEnum.V2
                Else
                    If configuracion.ImprimirParteViajeros Then
                        configuracion.GestionHoteleraVersion = GestionHoteleraVersionEnum.V1
                    End If
                End If
            Else
                ' When disabled, every field is cleared and the version is forced to V1, so
                ' nothing from the form is stored.
                configuracion.Activado = False
                configuracion.RutaArchivos = String.Empty
                configuracion.CodigoHotel = String.Empty
                configuracion.NombreHotel = String.Empty
                configuracion.Contador = 0
                configuracion.ImprimirParteViajeros = False
                configuracion.MostrarPrevisualizacionParteViajeros = False
                configuracion.Municipio = String.Empty
                configuracion.Provincia = String.Empty
                configuracion.CIFEstablecimiento = String.Empty
                configuracion.ImprimirPartePersonalizado = False
                configuracion.GestionHoteleraVersion = GestionHoteleraVersionEnum.V1
            End If
            ' Exceptions from persisting reach the Catch below and turn into the same error
            ' message and a False result.
            controlador.GuardarConfig(configuracion)
        Catch ex As Exception
            ErrorSavingMessage()
            Return False
        End Try
        Return True
    End Function

    Private Sub ErrorSavingMessage()
        MessageBox.Show(
            Localization.LocalizeResources.GetString(ResourceKeys.ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox1) + Environment.NewLine +
            Localization.LocalizeResources.GetString(ResourceKeys.ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox2) + Environment.NewLine +
            Localization.LocalizeResources.GetString(ResourceKeys.ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox3))
    End Sub

    ''' <summary>
    ''' Stops at the first failed check and does not report which one failed. Only the enabled case
    ''' is checked, and the CIF field is never required.
    ''' </summary>
    Public Function validate() As Boolean
        REM Si la gestion hotelera esta desactivada, pasamos
        If Not Activate.IsChecked = True Then
            ' An unchecked or indeterminate (Nothing) checkbox both pass validation.
            Return True
        End If

        If String.IsNullOrEmpty(Ruta.Text) Then
            Return False
        End If

        If String.IsNullOrEmpty(CodigoIdentificativo.Text) Then
            Return False
        End If

        ' Contador_TextChanged turns an empty counter into "0", so this check rarely fails in
        ' practice.
        If String.IsNullOrEmpty(Contador.Text) Then
            Return False
        End If

        If String.IsNullOrEmpty(NombreEstablecimiento.Text) Then
            Return False
        End If

        ' The folder must already exist; a path to a file also fails here.
        If Not Directory.Exists(Ruta.Text) Then
            Return False
        End If

        REM Si la impresion automatica de partes viajero esta activada, indicar si son obligatorios el municipio y la provincia
        If (chkImprimir.IsChecked = True) And (String.IsNullOrEmpty(Municipio.Text)) Then
            Return False
        End If

        REM Si la impresion automatica de partes viajero esta activada, indicar si son obligatorios el municipio y la provincia
        If (chkImprimir.IsChecked = True) And (String.IsNullOrEmpty(Provincia.Text)) Then
            Return False
        End If
        Return True
    End Function

    Public Function IsHotelIntegrationActive() As Boolean
        Return Activate.IsChecked
    End Function

    ''' <summary>
    ''' Shows the hint label while the pointer is over the cancel button.
    ''' </summary>
    Private Sub btnCancelCambios_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        lblCancelarCambios.Visibility = Visibility.Visible

    End Sub

    Private Sub btnCancelCambios_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        ' Hidden rather than Collapsed, so the label keeps its layout space and nothing around it
        ' shifts.
        lblCancelarCambios.Visibility = Visibility.Hidden
    End Sub

    Private Sub btnCancelCambios_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Discards unsaved edits by reloading the stored configuration into VM; the version field
        ' is not copied back. If nothing is stored, VM is left as it is.
        Dim cfg = controlador.LeerConfiguracion()
        If Not IsNothing(cfg) Then
            VM.GestionHoteleraActivada = cfg.Activado
            VM.Codigo = cfg.CodigoHotel
            VM.Nombre = cfg.NombreHotel
            VM.Contador = cfg.Contador
            VM.Ruta = cfg.RutaArchivos
            VM.ImprimirParteViajeros = cfg.ImprimirParteViajeros
            VM.MostrarPrevisualizacionParteViajeros = cfg.MostrarPrevisualizacionParteViajeros
            VM.Municipio = cfg.Municipio
            VM.Provincia = cfg.Provincia
            VM.CifEstablecimiento = cfg.CIFEstablecimiento
            VM.ImprimirDocumentoPersonalizado = cfg.ImprimirPartePersonalizado
        End If
    End Sub

    Private Sub Activate_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        VM.GestionHoteleraActivada = Activate.IsChecked
    End Sub

    Private Sub btnSelImgProc_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' A cancelled dialog returns the current path, so the text stays the same.
        Ruta.Text = ObtenerCarpetaSeleccionada(Ruta.Text)
    End Sub

    Public Function ObtenerCarpetaSeleccionada(ByVal strOrigen As String) As String
        Dim strNewOrigen As String = strOrigen
        Dim fbd As New Forms.FolderBrowserDialog()
        ' Opens the dialog at the current folder only when one has been entered.
        If Not String.IsNullOrEmpty(strNewOrigen) Then
            fbd.SelectedPath = strNewOrigen
        End If
        If fbd.ShowDialog() = Forms.DialogResult.OK Then
            strNewOrigen = fbd.SelectedPath
        End If
        Return strNewOrigen
    End Function

    REM solo admitir numeros
    Private Sub Contador_PreviewTextInput(ByVal sender As Object, ByVal e As System.Windows.Input.TextCompositionEventArgs)
        ' Each typed chunk must parse as an integer, so letters, spaces and a lone minus sign are
        ' rejected before they reach the box.
        e.Handled = Not IsTextAllowed(e.Text)
    End Sub

    REM solo numeros
    Private Function IsTextAllowed(ByVal p1 As String) As Boolean
        Dim value As Integer
        ' Used only as a parse test; the parsed value is discarded.
        Return Int32.TryParse(p1, value)
    End Function

    REM restringir de 000 a 999
    Private Sub Contador_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        Dim value As Integer
        Dim tb As TextBox = CType(sender, TextBox)
        ' Any unparsable text, including an empty box after deleting, becomes "0". Setting Text
        ' raises this handler again, and "0" parses, so the recursion stops there.
        If (Int32.TryParse(tb.Text, value) = False) Then
            tb.Text = "0"
            Exit Sub

        End If
        If value < 0 Then
            tb.Text = 0
        End If
        ' For example, typing 1234 yields 999. Setting Text re-raises the handler, where 999
        ' passes unchanged.
        If value > 999 Then
            tb.Text = 999
        End If

    End Sub

    REM solo numeros
    Private Sub Contador_Pasting(ByVal sender As Object, ByVal e As DataObjectPastingEventArgs)
        ' Pasting skips PreviewTextInput, so every paste is cancelled rather than filtered.
        e.CancelCommand()

    End Sub

    REM lanza en el navegador respectivo el link
    Private Sub Hyperlink_RequestNavigate(sender As Object, e As System.Windows.Navigation.RequestNavigateEventArgs)
        ' Opens the link with the shell's default handler. Marking it handled stops the built-in
        ' navigation.
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(e.Uri.AbsoluteUri))
        e.Handled = True
    End Sub

    Private Sub BtnAbrirDocumentoMuestra_Click(sender As Object, e As RoutedEventArgs)
        Dim cntrlHoteles As ControlHoteles = New ControlHoteles()
        ' Extracts the sample document and opens it in WordPad. The path is quoted so that spaces
        ' survive as a single argument.
        Dim path As String = cntrlHoteles.ExtraerDocumentoPrueba()
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo() With {
             .FileName = "wordpad",
             .Arguments = String.Format("""{0}""", path)
        })

    End Sub

    Private Sub BtnAbrirDocumento_Click(sender As Object, e As RoutedEventArgs)
        Dim cntrlHoteles As ControlHoteles = New ControlHoteles()
        ' Same as the sample button, but opens the custom template path.
        Dim path As String = cntrlHoteles.ObtenerRutaPlantilla()
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo() With {
             .FileName = "wordpad",
             .Arguments = String.Format("""{0}""", path)
        })

    End Sub

    ''' <summary>
    ''' Uses the saved configuration, not unsaved form values, and does nothing when none is stored.
    ''' Placeholders are collected first, then replaced in the template, saved and printed, with
    ''' preview taken from the saved setting.
    ''' </summary>
    Private Sub BtnImprimirDocumentoMuestra_Click(sender As Object, e As RoutedEventArgs)
        Dim cntrlHoteles As ControlHoteles = New ControlHoteles()
        Dim configuracion = cntrlHoteles.LeerConfiguracion()
        If IsNothing(configuracion) Then Exit Sub
        Dim templatePath As String = cntrlHoteles.ExtraerDocumentoPrueba()


        Dim customValuesToReplace = New Dictionary(Of String, String)
        Dim doc As IntnDocumentoIdentidad = prepareExampleNtnDoc()
        Dim checkInDate As DateTime = DateTime.Now
        ' Identity fields from the example document go in first, then the establishment
        ' placeholders.
        LOPD.ParseIntnDocumentoIdentidad.ParseToValueDictionary(doc, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###CIF###", configuracion.CIFEstablecimiento, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###NOMBREESTABLECIMIENTO###", configuracion.NombreHotel, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###MUNICIPIOESTABLECIMIENTO###", configuracion.Municipio, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###PROVINCIAESTABLECIMIENTO###", configuracion.Provincia, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###PARTENUM###", GetNumberAndLine(), customValuesToReplace)
        ' The check-in date is today in ddMMyyyy, for example 19 March 2019 gives "19032019".
        LOPD.ParseCustomValue.ParseToValueDictionary("###FECHAENTRADA###", checkInDate.ToString("ddMMyyyy"), customValuesToReplace)

        Dim certificatePrinter As LOPD.LOPD_Document = New LOPD.LOPD_Document(templatePath)
        certificatePrinter.ReplaceDocumentValues(customValuesToReplace)
        certificatePrinter.SaveDocument()
        certificatePrinter.PrintDocument(configuracion.MostrarPrevisualizacionParteViajeros)

    End Sub

    ''' <summary>
    ''' Same flow as the sample print, except that it fills the custom template from
    ''' ObtenerRutaPlantilla.
    ''' </summary>
    Private Sub BtnImprimirDocumentoPersonalizado_Click(sender As Object, e As RoutedEventArgs)
        Dim cntrlHoteles As ControlHoteles = New ControlHoteles()
        Dim configuracion = cntrlHoteles.LeerConfiguracion()
        If IsNothing(configuracion) Then Exit Sub
        Dim templatePath As String = cntrlHoteles.ObtenerRutaPlantilla()


        Dim customValuesToReplace = New Dictionary(Of String, String)
        Dim doc As IntnDocumentoIdentidad = prepareExampleNtnDoc()
        Dim checkInDate As DateTime = DateTime.Now
        LOPD.ParseIntnDocumentoIdentidad.ParseToValueDictionary(doc, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###CIF###", configuracion.CIFEstablecimiento, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###NOMBREESTABLECIMIENTO###", configuracion.NombreHotel, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###MUNICIPIOESTABLECIMIENTO###", configuracion.Municipio, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###PROVINCIAESTABLECIMIENTO###", configuracion.Provincia, customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###PARTENUM###", GetNumberAndLine(), customValuesToReplace)
        LOPD.ParseCustomValue.ParseToValueDictionary("###FECHAENTRADA###", checkInDate.ToString("ddMMyyyy"), customValuesToReplace)

        Dim certificatePrinter As LOPD.LOPD_Document = New LOPD.LOPD_Document(templatePath)
        certificatePrinter.ReplaceDocumentValues(customValuesToReplace)
        certificatePrinter.SaveDocument()
        certificatePrinter.PrintDocument(configuracion.MostrarPrevisualizacionParteViajeros)

    End Sub

    ''' <summary>
    ''' Fixed fictitious traveller data, used only to fill the test prints.
    ''' </summary>
    Private Function prepareExampleNtnDoc() As IntnDocumentoIdentidad
        Return New ntnDocumentoIdentidad() With {
            .NumeroDocumento = "00000001Z",
            .TipoDeDocumento = ntnTipoDocumento.IDENTIFICACION_ESPECIAL,
            .FechaExpedicion = "19/03/2019",
            .NombreApellidoPrimero = "Ejemplo",
            .NombreApellidoSegundo = "Muestra",
            .NombrePropio = "Nombre",
            .Sexo = ntnSexo.Masculino,
            .FechaNacimiento = "24/01/1980",
            .Nacion = "España",
            .Domicilio = "Calle Ejemplo 1 1ºB",
            .Localidad = "Villaejemplo",
            .Provincia = "Provincia Ejemplo"
        }
    End Function

    ''' <summary>
    ''' Builds the part number as the extension of the hotel file without its dot, a hyphen, then
    ''' the file's line count, with a minimum of 1. For example, a file ending ".123" with 5 lines
    ''' gives "123-5", and an empty one gives "123-1".
    ''' </summary>
    Private Function GetNumberAndLine() As String
        Dim helper As ControlHoteles = New ControlHoteles()
        Dim archivo = helper.ObtenerArchivo(helper.LeerConfiguracion())
        ' Reads the whole file; File.ReadAllLines throws if it does not exist, and that exception
        ' reaches the click handler.
        Dim numberOfLines = File.ReadAllLines(archivo).Count
        If numberOfLines < 1 Then numberOfLines = 1
        Return Path.GetExtension(archivo).Replace(".", String.Empty) + "-" + numberOfLines.ToString()
    End Function
End Class
