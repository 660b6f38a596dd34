' Handles the hotel check-in step for a scanned identity document. It reads the hotel
' configuration and picks the V1 or V2 routine by its version. That routine asks the operator for
' dates through the PedirFecha dialog, validates the document, can print the traveller report and
' records the visit. One ControlHoteles instance, created in the constructor, handles
' configuration, validation and visit creation, while the V2 report path and the part-number
' helper create their own instances. Each routine re-reads the configuration instead of receiving
' it from the dispatcher. V1 prints through ReportsHoteles, and V2 fills a LOPD template from
' placeholder tokens.
Imports Lorvivex.DigiIdentidad.Localization

Friend Class ControladorGestionHotelera
    Private _controlador As Hoteles.ControlHoteles
    Private Property controlador() As Hoteles.ControlHoteles
        Get
            Return _controlador
        End Get
        Set(ByVal value As Hoteles.ControlHoteles)
            _controlador = value
        End Set
    End Property
    Private _controladorReports As Hoteles.ReportsHoteles
    Private Property controladorReports() As Hoteles.ReportsHoteles
        Get
            Return _controladorReports
        End Get
        Set(ByVal value As Hoteles.ReportsHoteles)
            _controladorReports = value
        End Set
    End Property
    ''' <summary>
    ''' Both helpers are created here and nothing else assigns them, so every method using the
    ''' properties can rely on them being set.
    ''' </summary>
    Public Sub New()
        controlador = New Hoteles.ControlHoteles
        controladorReports = New Hoteles.ReportsHoteles
    End Sub

    ''' <summary>
    ''' Returns True on every path: when no configuration exists, after either versioned routine
    ''' runs, or when the version is unrecognised. The Boolean returned by V1 or V2 does not reach
    ''' the caller.
    ''' </summary>
    Friend Function RealizarGestionHotelera(ByVal Documento As Core.ntnDocumentoIdentidad) As Boolean

        Dim configuracionHotel As Hoteles.ConfiguracionHotel = controlador.LeerConfiguracion()

        'pase seguro en caso de que se traspase una configuracion hotel vacia
        Dim resultadoTratamiento As Boolean

        ' A missing configuration skips all hotel handling, with no dialog, validation or visit.
        If Information.IsNothing(configuracionHotel) Then
            resultadoTratamiento = True
        Else
            If configuracionHotel.GestionHoteleraVersion = Hoteles.GestionHoteleraVersionEnum.V1 Then
                RealizarGestionHoteleraV1(Documento)
            ElseIf configuracionHotel.GestionHoteleraVersion = Hoteles.GestionHoteleraVersionEnum.V2 Then
                RealizarGestionHoteleraV2(Documento)
            Else
                ' An unrecognised version is only logged, and the method still returns True below.
                SimpleLog.Log("Desconozco la version de gestión hotelera configurada", False)
            End If

            resultadoTratamiento = True

        End If
        Return resultadoTratamiento
    End Function

    ''' <summary>
    ''' Returns False when the operator cancels, validation fails, no entry date was chosen, the
    ''' visit cannot be created or any step in the Try throws. Returns True when the configuration
    ''' is missing or not Activado, or when the whole flow succeeds.
    ''' </summary>
    Private Function RealizarGestionHoteleraV1(ByVal Documento As Core.ntnDocumentoIdentidad) As Boolean
        Dim resultadoTratamiento As Boolean

        Dim configuracionHotel As Hoteles.ConfiguracionHotel = controlador.LeerConfiguracion
        If Not (Information.IsNothing(configuracionHotel)) Then
            If configuracionHotel.Activado Then

                Dim pedirFechaExpedicion As New PedirFecha
                'si la fecha de expedicion ya existe no la pedimos
                If Not Information.IsNothing(Documento.FechaExpedicion) OrElse Documento.TipoDeDocumento = Core.ntnTipoDocumento.Residencia Then
                    ' Residence documents also collapse the expedition date field, even when they
                    ' carry no expedition date.
                    pedirFechaExpedicion.ColapsarFechaExpedicion()
                End If
                pedirFechaExpedicion.ShowDialog()
                If pedirFechaExpedicion.HaCancelado Then
                    resultadoTratamiento = False
                    ' The GoTo jumps past the final assignment of True, so the False set here is
                    ' what gets returned.
                    GoTo label_resultado
                Else
                    If pedirFechaExpedicion.NOPedirFechaExpedicion Then
                        'no renovar el valor
                    Else
                        ' The "/" in the format is the current culture's date separator, so 5
                        ' March 2021 becomes "05/03/2021" under a culture that uses slashes.
                        Documento.FechaExpedicion = pedirFechaExpedicion.FechaExpedicion.SelectedDate.Value.ToString("dd/MM/yyyy")
                    End If

                End If

                ' Anything thrown by validation, printing or visit creation lands in the Catch
                ' below and yields False.
                Try
                    If Not controlador.ValidarDatos(Documento) Then
                        MsgBox(LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxFaltanDatos) & Environment.NewLine & LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorFavor))

                        resultadoTratamiento = False
                        GoTo label_resultado
                    End If


                    ' The entry date comes from the same dialog as the expedition date. A Nothing
                    ' value ends the flow with False before any printing or visit.
                    Dim fechaEntrada As Date? = pedirFechaExpedicion.ValorSeleccionado
                    If Information.IsNothing(fechaEntrada) Then
                        resultadoTratamiento = False
                        GoTo label_resultado
                    End If

                    ' Printing runs before CrearVisita, so a report may already be printed when
                    ' the visit is then refused.
                    If configuracionHotel.ImprimirParteViajeros Then
                        PrintReport(Documento, fechaEntrada.Value, configuracionHotel.MostrarPrevisualizacionParteViajeros)
                    End If
                    If Not controlador.CrearVisita(Documento, fechaEntrada.Value) Then
                        resultadoTratamiento = False
                        GoTo label_resultado
                    End If


                Catch ex As Exception
                    MsgBox(LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxLosDatosNo) & Environment.NewLine & LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorfavorRevise))
                    resultadoTratamiento = False
                    GoTo label_resultado
                End Try

            Else
                'no tenemos activado el tratamiento del hotel
            End If
        End If
        ' Reached by the successful path and by the missing or disabled configuration cases, which
        ' skip everything above.
        resultadoTratamiento = True
label_resultado:
        Return resultadoTratamiento
    End Function

    ''' <summary>
    ''' Follows the same steps and results as V1, and differs only in how the traveller report is
    ''' printed.
    ''' </summary>
    Private Function RealizarGestionHoteleraV2(ByVal documento As Core.ntnDocumentoIdentidad) As Boolean
        Dim resultadoTratamiento As Boolean

        Dim configuracionHotel As Hoteles.ConfiguracionHotel = controlador.LeerConfiguracion
        If Not (Information.IsNothing(configuracionHotel)) Then
            If configuracionHotel.Activado Then

                Dim pedirFechaExpedicion As New PedirFecha
                'si la fecha de expedicion ya existe no la pedimos
                If Not Information.IsNothing(documento.FechaExpedicion) OrElse documento.TipoDeDocumento = Core.ntnTipoDocumento.Residencia Then
                    pedirFechaExpedicion.ColapsarFechaExpedicion()
                End If
                pedirFechaExpedicion.ShowDialog()
                If pedirFechaExpedicion.HaCancelado Then
                    resultadoTratamiento = False
                    GoTo label_resultado
                Else
                    If pedirFechaExpedicion.NOPedirFechaExpedicion Then
                        'no renovar el valor
                    Else
                        documento.FechaExpedicion = pedirFechaExpedicion.FechaExpedicion.SelectedDate.Value.ToString("dd/MM/yyyy")
                    End If

                End If

                Try
                    If Not controlador.ValidarDatos(documento) Then
                        MsgBox(LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxFaltanDatos) & Environment.NewLine & LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorFavor))

                        resultadoTratamiento = False
                        GoTo label_resultado
                    End If


                    Dim fechaEntrada As Date? = pedirFechaExpedicion.ValorSeleccionado
                    If Information.IsNothing(fechaEntrada) Then
                        resultadoTratamiento = False
                        GoTo label_resultado
                    End If

                    If configuracionHotel.ImprimirParteViajeros Then
                        ' The version is checked again on the configuration read at the top of
                        ' this method. If that read reports V1, the V1 report is printed here.
                        If configuracionHotel.GestionHoteleraVersion = Hoteles.GestionHoteleraVersionEnum.V1 Then
                            PrintReport(documento, fechaEntrada.Value, configuracionHotel.MostrarPrevisualizacionParteViajeros)
                        ElseIf configuracionHotel.GestionHoteleraVersion = Hoteles.GestionHoteleraVersionEnum.V2 Then
                            ' The template path reads files and prints inside the Try, so a
                            ' missing template or part file ends in the error message and False.
                            PrintReportV2(documento, fechaEntrada.Value, configuracionHotel.MostrarPrevisualizacionParteViajeros)
                        End If

                    End If
                    If Not controlador.CrearVisita(documento, fechaEntrada.Value) Then
                        resultadoTratamiento = False
                        GoTo label_resultado
                    End If


                Catch ex As Exception
                    MsgBox(LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxLosDatosNo) & Environment.NewLine & LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorfavorRevise))
                    resultadoTratamiento = False
                    GoTo label_resultado
                End Try

            Else
                'no tenemos activado el tratamiento del hotel
            End If
        End If
        resultadoTratamiento = True
label_resultado:
        Return resultadoTratamiento
    End Function

    ''' <summary>
    ''' Both versioned routines send their V1-style report through the shared ReportsHoteles
    ''' instance.
    ''' </summary>
    Private Sub PrintReport(ByVal Documento As Core.ntnDocumentoIdentidad, fechaEntrada As Date, showpreview As Boolean)
        controladorReports.PrintReport(Documento, fechaEntrada, showpreview)
    End Sub

    Private Sub PrintReportV2(ByVal Documento As Core.ntnDocumentoIdentidad, fechaEntrada As Date, showpreview As Boolean)

        ' A fresh ControlHoteles supplies the configuration and template path, separate from the
        ' instance held in the property.
        Dim control = New Hoteles.ControlHoteles()
        Dim config = control.LeerConfiguracion()
        Dim rutaPlantilla = control.ObtenerRutaPlantilla()

        Dim docValueDictionary As New Dictionary(Of String, String)
        Dim _document As New LOPD.LOPD_Document(rutaPlantilla)

        ' Document fields are added first, and the establishment, part-number and date tokens are
        ' then added to the same dictionary.
        LOPD.ParseIntnDocumentoIdentidad.ParseToValueDictionary(Documento, docValueDictionary)

        LOPD.ParseCustomValue.ParseToValueDictionary("###CIF###", config.CIFEstablecimiento, docValueDictionary)
        LOPD.ParseCustomValue.ParseToValueDictionary("###NOMBREESTABLECIMIENTO###", config.NombreHotel, docValueDictionary)
        LOPD.ParseCustomValue.ParseToValueDictionary("###MUNICIPIOESTABLECIMIENTO###", config.Municipio, docValueDictionary)
        LOPD.ParseCustomValue.ParseToValueDictionary("###PROVINCIAESTABLECIMIENTO###", config.Provincia, docValueDictionary)
        ' VB calls GetNumberAndLine here without parentheses, and its string, e.g. "017-42", fills
        ' the part-number token.
        LOPD.ParseCustomValue.ParseToValueDictionary("###PARTENUM###", GetNumberAndLine, docValueDictionary)
        ' Unlike the expedition date, the entry date has no separators, so 5 March 2021 becomes
        ' "05032021".
        LOPD.ParseCustomValue.ParseToValueDictionary("###FECHAENTRADA###", fechaEntrada.ToString("ddMMyyyy"), docValueDictionary)

        ' Placeholders are replaced first, the document is then saved, and only then printed, with
        ' or without preview.
        _document.ReplaceDocumentValues(docValueDictionary)
        _document.SaveDocument()

        _document.PrintDocument(showpreview)


    End Sub

    ''' <summary>
    ''' Builds the part number from the configured file. A file ending in ".017" with 42 lines gives
    ''' "017-42".
    ''' </summary>
    Private Function GetNumberAndLine() As String
        Dim control As New Hoteles.ControlHoteles
        Dim ruta As String = control.ObtenerArchivo(control.LeerConfiguracion)
        ' Counting the lines of ReadAllLines gives the file's line count, so an empty file gives 0
        ' and is then raised to 1, e.g. "017-1".
        Dim _lastLine As Integer = Linq.Enumerable.Count(System.IO.File.ReadAllLines(ruta))
        If _lastLine < 1 Then _lastLine = 1
        ' Only the dot is stripped from the extension. A file with no extension yields just "-"
        ' plus the count, e.g. "-42".
        Return System.IO.Path.GetExtension(ruta).Replace(".", String.Empty) & "-" & _lastLine.ToString
    End Function


End Class
