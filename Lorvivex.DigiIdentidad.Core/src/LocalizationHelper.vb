' Translates fixed Spanish user messages into English when the configured localization starts with
' EN, and otherwise returns them unchanged. LocalizarTexto reads the localization through
' LeerLocalizacion on every call and looks the whole message up in EngDictionary. A message with
' no entry comes back as given. Both dictionaries are shared and filled once, when the class is
' first used.
Imports Lorvivex.DigiIdentidad.Core.Configuracion

Friend Class LocalizationHelper

    ''' <summary>
    ''' Keys must match the message exactly, character for character and case included, since the
    ''' dictionary uses the default string comparer. Adding a key that already exists makes the
    ''' initializer throw on first use of the class, so new keys must be unique. Values may repeat,
    ''' as the two path-configuration messages both map to the same English text. Keys built with
    ''' Environment.NewLine match only text built the same way on the same platform.
    ''' </summary>
    Private Shared Property EngDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
            {"No se ha podido leer ningún código de Barras del tipo indicado", "No barcode of the suplied type was found."},
            {"Correcto", "Ok"},
            {"Error", "Error"},
            {"Falla la conexión con el escáner", "Scanner conection fail"},
            {"No se encuentra disponible un driver de escáner válido", "No valid driver was found"},
            {"Operación cancelada", "Operation cancelled"},
            {"Errores tratamiento Imagen", "image processing error"},
            {"Errores Configuración de Rutas. Revise Config.xml", "Configuration Path error. Check Config.xml"},
            {"Error en la configuración de la carpeta Temporal. Revise Config.xml", "Configuration Path error. Check Config.xml"},
            {"Errores al Realizar OCR.", "OCR Error"},
            {"Detección imagen volteada.", "Image rotated detected"},
            {"No se ha detectado una la línea con carácteres CMC7", "No CMC7 line detected"},
            {"Se ha detectado un CMC7, pero no se ha leído correctamente", "CMC7 Detected, but failed triying to read it"},
            {"El área seleccionada en la imagen es superior al tamaño de esta. Redibuje el area seleccionada", "Selected área is bigger than the image size. Redraw the selected area"},
            {"Error al procesar cheque (ObtenerChequeCaraAnt)", "Error processing bank check (ObtenerChequeCaraAnt)"},
            {"La lectura CMC7 es una característica avanzada de DigiIdentidad, y debe ser" & System.Environment.NewLine & "activada en la pantalla de opciones, siguiendo las instrucciones pertinentes.", "CMC7 reading is an advanced option for DigiIdentidad, and it must be " & System.Environment.NewLine & "activated in the configuration screen, following the instructions"},
            {"No ha pasado ninguna imagen del reverso de un eDNI, para ser leída por OCR en la función Obtener_Datos_eDni_CaraB", "No reverse of ID Card eDNI type was provided for being OCR readed by Obtener_Datos_eDni_CaraB"},
            {"No se tiene acceso a la carpeta archivos Temporales", "Temp folder can't be accessed"},
            {"NO se han podido encontrar las esquinas de las imágenes", "Image corners was not found"},
            {"El escáner RICOH Aficio 2018 no está soportado por DigiIdentidad", "The scanner RICOH Aficio 2018 is not supported by DigiIdentidad"},
            {"No ha introducido ningun documento en la lámpara del escáner.", "There isn't any document on the scanner lamp"},
            {"El modelo de escáner seleccionado, no permite abrir el formulario de Configuración. Solo es necesario para definir caracterísitcas especiales, calibrar ciertos moedelos escáner, etc.", "The selected model don't allow to open the Configuration Form. It's only needed for special features and calibrating some models of scanners."},
            {"Escáner apagado o desconectado. Falló la comunicación con el escáner", "The scanner is off or disconnected. Communication fail."},
            {"No ha indicado ninguna carpeta para ser procesada en la Propiedad ProcesarRutaCarpetaOrigen", "The property ProcesarRutaCarpetaOrigen/ProcessSourcePath must be setted"},
            {"No ha instanciado el Objeto de la propiedad Documento Procesado", "The property ProcessedDocument must be instantiated"},
            {"No ha indicado ninguna ruta del archivo a ser procesado en la DocumentoProcesado.propiedad RutaImagenAnverso", "No value supplied for the property ProcessedDocument.ReverseImagePath"},
            {"No ha colocado ninguna imagen en el escáner", "No image found in the scanner"},
            {"Error en la Detección de Tipos: No se han podido leer los patrones. Revise su instalación", "Document type detection error: Patterns file not found. Check the installation process"},
            {"No se ha podido indicar la ruta de la cara donde se debe encontrar la foto", "The path of the side of the document with the picture can not be setted"},
            {"El Documento de Identidad no tiene Firma", "This document has not signature"},
            {"Este Documento de Identidad es Desconocido, no se puede localizar la Firma", "Unknown document. The signature can not be located"},
            {"Error al convertir la cara A del documento. Error de memoria", "Error transforming the observe side of the document. Memory error"},
            {"Error al convertir la cara B del documento. Error de memoria", "Error transforming the reverse side of the document. Memory error"},
            {"Excepcion no controloda del Motor OCR", "OCR Exception"},
            {"No se ha podido leer el documento por OCR", "OCR Error"},
            {"El Stream del anverso no puede ser nulo", "The input stream for the observe can't be null"},
            {"El ImageID {0} no parece válido. La imagen se ha liberado o no corresponde a una imagen", "ImageID {0} does not seem valid. It has been released or isn't an image ID"},
            {"Error al realizar OMR.", "OMR Error"},
            {"No dispone de licencia para Acuses de recibo", "Your license don't allow to read receipt aknowledgements"}
            }

    ''' <summary>
    ''' Pairs Spanish fragments with English text. Several keys begin with ". " or end with a space
    ''' or " = ", which marks them as pieces of longer messages rather than whole messages.
    ''' </summary>
    Private Shared Replacements As New Dictionary(Of String, String) From {
            {"Error desconocido al comunicar con ", "Unknown error trying to access the scanner device."},
            {". Pruebe a enceder el dispositivo", ". Check that the device is on."},
            {". No se ha podido Rotar la Imagen", ". The image couln't be rotated"},
            {"No se tiene acceso a la carpeta indicada en la propiedad ProcesarRutaCarpetaOrigen", "Error trying to access to the folder supplied for the property ProcesarRutaCarpetaOrigen/ProcessSourcePath: "},
            {"No se tiene acceso al archivo indicado en DocumentoProcesado.RutaImagenAnverso =", "Error trying to access to the folder supplied for the property ProcessedDocument.ObserveImagePath: "},
            {"No se ha encontrado la carpeta de los diccionarios de OCR = ", "The OCR dictionary folder can't be found: "},
            {"Error de Imagen. Error en el archivo ", "Image Error. File:"}
            }

    ''' <summary>
    ''' Delegates to GetLocalizacion, reached through the Configuracion import. LocalizarTexto calls
    ''' it on each translation, so the setting is not cached in this class.
    ''' </summary>
    Public Shared Function LeerLocalizacion() As String
        Return GetLocalizacion()
    End Function

    Public Shared Function LocalizarTexto(ByVal Texto As String) As String
        Dim TextoLocalizado As String
        Dim TextoAPasar As String = Texto
        Select Case True
            ' Upper-casing makes the check case-insensitive: "en-GB" and "EN" both select English,
            ' while "es-ES" or any other value falls to Case Else and returns the text untouched.
            Case LeerLocalizacion.ToUpper.StartsWith("EN")
                ' Lookup is on the whole text. A message already passed through String.Format,
                ' such as the ImageID {0} one, no longer equals its key and is returned
                ' untranslated. When English is selected, a Nothing Texto makes ContainsKey throw
                ' ArgumentNullException.
                TextoLocalizado = If(EngDictionary.ContainsKey(TextoAPasar), EngDictionary(TextoAPasar), TextoAPasar)
            Case Else
                TextoLocalizado = TextoAPasar
        End Select
        Return TextoLocalizado
    End Function

End Class
