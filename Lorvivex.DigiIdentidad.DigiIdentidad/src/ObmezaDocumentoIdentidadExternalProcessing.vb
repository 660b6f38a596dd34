' Saves a finished identity document: it picks a destination, writes the images, then the XML and,
' optionally, a CSV. The destination is either a DigiGen-style case folder or the processed-images
' folder. When acknowledgement of receipt (acuse de recibo) is active, both are replaced by a
' per-sede folder with a composed name, and no XML is written. Each step runs only if the earlier
' ones succeeded. Any failure returns False and passes the reason back through strMensajeError.
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Integracion

Public Class ObmezaDocumentoIdentidadExternalProcessing
    Implements IObmezaDocumentoIdentidadExternalProcessing

    ''' <summary>
    ''' strMensajeError is written only on failure. True is returned only when every step has
    ''' finished.
    ''' </summary>
    Public Function GuardarDocumento(currentDoc As ntnDocumentoIdentidad, ByRef strMensajeError As String) As Boolean Implements IObmezaDocumentoIdentidadExternalProcessing.GuardarDocumento

        Try
            Dim estadoAR As EstadoAcuseRecibo = New EstadoAcuseRecibo()
            Dim ARActivo As Boolean = estadoAR.EstaActivado

            ' Looked up from the front-image path before anything is written. Only the
            ' acuse-de-recibo CSV generator uses it.
            Dim esDuduso As Boolean = DocumentoEstaEnDudosos(currentDoc)

            Dim nombreFichero As String = currentDoc.NumeroDocumento
            ' The document number, stripped of characters that are invalid in file names, is the
            ' base name for the images, XML and CSV.
            nombreFichero = QUITARCARACTERESNOVALIDOSNOMBREFILES(nombreFichero)

            Dim rutaCarpeta As String
            Dim rutaArchivo As String

            'Tratamiento de Imagenes y .xml
            If OpcionesCarpetas.Default.OrganizarComoDigigen Then 'Grabar .xml y Imagenes procesadas en estructura tipo DigiGen
                rutaCarpeta = ObtenerRutaExpediente(nombreFichero)
                ' Removes the last character, whatever it is, and then adds a backslash if one is
                ' missing. A path that ends in a backslash therefore comes back unchanged, ready
                ' for the file name to be concatenated.
                rutaCarpeta = rutaCarpeta.Substring(0, rutaCarpeta.Length - 1)
                If Not rutaCarpeta.EndsWith("\") Then
                    rutaCarpeta = rutaCarpeta + "\"
                End If
                rutaArchivo = rutaCarpeta + nombreFichero

                Dim strNombrePropio As String
                ' Given name and both surnames are joined with spaces and trimmed, so an empty
                ' surname leaves no trailing space. The result is appended in parentheses to the
                ' base name.
                strNombrePropio = (currentDoc.NombrePropio + " " + currentDoc.NombreApellidoPrimero + " " + currentDoc.NombreApellidoSegundo).Trim
                rutaArchivo = rutaArchivo + "(" + strNombrePropio + ")"
            Else                                                  'Multiples carpetas de salida para las imagenes procesadas, Grabar .xml en su carpeta
                rutaCarpeta = RutaCarpetasImagenesProcesadas()
                ' The parts are joined by plain concatenation, so the processed-images folder must
                ' already end in a separator.
                rutaArchivo = rutaCarpeta + nombreFichero
            End If

            Dim tcExtensionArchivos As String = String.Empty
            ' With acuse de recibo active, the path chosen above is discarded. Images go under a
            ' subfolder named after the sede inside the processed-images folder, and that
            ' subfolder is created if missing.
            If ARActivo Then
                Dim rutasede = Path.Combine(RutaCarpetasImagenesProcesadas(), currentDoc.ResultadoAcuseRecibo.Sede)
                If Not Directory.Exists(rutasede) Then
                    Directory.CreateDirectory(rutasede)
                End If
                ' The name is number_resultDate_scanDate_notifier_result, with both dates as
                ' yyyyMMdd and the last two parts left-padded to two digits. For example, notifier
                ' "7" and result 3 end in "_07_03". If a date has no value, .Value throws, and the
                ' catch returns False.
                Dim nombreCarpeta = String.Format("{0}_{1}_{2}_{3}_{4}",
                                                  nombreFichero,
                                                  currentDoc.ResultadoAcuseRecibo.FechaResultado.Value.ToString("yyyyMMdd"),
                                                  currentDoc.ResultadoAcuseRecibo.FechaEscaneo.Value.ToString("yyyyMMdd"),
                                                  currentDoc.ResultadoAcuseRecibo.Notificador.PadLeft(2, "0"c),
                                                  CStr(CType(currentDoc.ResultadoAcuseRecibo.Casillas.Resultado, Integer)).PadLeft(2, "0"c))
                rutaArchivo = Path.Combine(rutasede, nombreCarpeta)
                ' Only this path passes an explicit extension. Otherwise GuardarImagenesComo
                ' receives an empty string.
                tcExtensionArchivos = "jpg"
                SimpleLog.Log(String.Format("El archivo {0} se guardará en procesados como: {1}", currentDoc.RutaImagenAnverso, rutaArchivo & "." & tcExtensionArchivos), False)
            End If

            Dim resultGuardarImagen As Resultado
            resultGuardarImagen = currentDoc.GuardarImagenesComo(rutaArchivo,
                                                                 OpcionesFormatoSalida.Default.FormatoImagen,
                                                                 OpcionesFormatoSalida.Default.NivelCompresion,
                                                                 tcExtensionArchivos)
            ' Codigo is tested as a truth value, so any nonzero code counts as failure. Its Texto
            ' becomes the error, and no XML or CSV is written.
            If resultGuardarImagen.Codigo Then
                strMensajeError = resultGuardarImagen.Texto
                Return False
            End If

            'Grabar el .xml
            If Not ARActivo Then
                rutaCarpeta = RutaCarpetasDatos()
                rutaArchivo = rutaCarpeta + nombreFichero + ".xml"
                Dim rutaguardadoxml As String = rutaArchivo

                currentDoc.SerializaraXML(rutaguardadoxml)

                'Variables de Control para DigiIdentidad-DigiGen
                If OpcionesCarpetas.Default.OrganizarComoDigigen Then 'Grabar .xml en la estructura del DigiGen
                    ' In the DigiGen layout, the XML just written is also handed to the DigiGen
                    ' integration, with the number as name and "Datos" as its section argument.
                    ModIntegraciónDigiGen.clsDigigen.ProcesarArchivoDigiGen(rutaguardadoxml, True, False, False, False, nombreFichero, "Datos", rutaguardadoxml, 1)
                End If                                                                   'FIN Variables de Control para DigiIdentidad-DigiGen

            End If

            If OpcionesCarpetas.Default.ExportaraCSV Then
                ' Acuse-de-recibo CSVs go through their own generator, which also receives the
                ' dudosos flag. Otherwise the document exports itself to the CSV folder under its
                ' number.
                If ARActivo Then
                    Dim generador As New AcuseReciboGeneradorCSV
                    generador.GenerarCSV(currentDoc, esDuduso)
                Else
                    Dim rutaExportarCSV As String = RutaCarpetasExportadosCSV() + nombreFichero + ".csv"
                    currentDoc.ExportaraCSV(rutaExportarCSV)
                End If
            End If

        Catch ex As Exception
            ' Any exception ends the save. The message goes back to the caller, and both the
            ' message and the full exception text are logged.
            strMensajeError = ex.Message
            SimpleLog.Log(ex.Message, False)
            SimpleLog.Log(ex.ToString, False)
            Return False

        End Try

        Return True
    End Function

    Private Function DocumentoEstaEnDudosos(currentDoc As ntnDocumentoIdentidad)
        ' The function is declared without a return type, so it returns Object, which the caller
        ' converts to Boolean on assignment.
        Return AlmacenDudosos.PathEnDudosos(currentDoc.RutaImagenAnverso)
    End Function

End Class
