Imports Lorvivex.BarcodeReader.Interfaces
Imports DeteccionTiposDeDocumentos

''' <summary>
''' ResDocIdentidad and ImageIDOriginal must be set before ObtenerDatos or DetectarTipoCodBarras is
''' called; an image ID of 0 is rejected.
''' </summary>
Friend Class Obtener_CodigoBarras

    Private Property TipoCodigoBarras As EnumBarcodeType = EnumBarcodeType.Enum_BarcodeType_1D_Barcode

    Public ResDocIdentidad As ntnDocumentoIdentidad
    Public ImageIDOriginal As Integer
    ''' <summary>
    ''' Nos indica si estamos pocesando la cara B del documento
    ''' </summary>
    ''' <remarks></remarks>
    Public ProcesarCaraB As Boolean = False

    Public Function ObtenerDatos() As Resultado

        Dim oRes As New Resultado
        oRes.Codigo = EResultado.Correcto

        Dim zonaAnverso As ZonaImagen = Nothing
        Try

            If Me.ImageIDOriginal = 0 Then
                oRes.Codigo = EResultado.ErrorImagen
                Return oRes
            End If

            '******************************************************************
            'recibe como parámetro el tipo de Código de Barras que vamos a 
            'escanear, y va repitiendo el proceso acotando sobre los distintos 
            'tipos de códigos de barras, hasta que lee algún resultado o intenta
            'todas las posiblidades 
            '******************************************************************
            Call AsignarTipoCodigoBarrasConTipoDoc()

            'inicio el código de barras
            Dim barReader As IBarCodeReader
            ' ObtenerLector may return Nothing; the next call then throws, and that ends up as
            ' EResultado.General.
            barReader = New ntnBarcode().ObtenerLector()

            If Me.ProcesarCaraB = False Then
                zonaAnverso = glAsignarZonaimagen_Anverso
            Else
                zonaAnverso = glAsignarZonaimagen_Reverso
            End If

            barReader.ResetCoords()
            barReader.ScanMode = EnumScanMode.FastWithZone

            Dim respuesta As List(Of IBarcodeResponse)

            'En primer lugar seleccionamos el área de la imagen para hacer el reconocimiento
            If Not IsNothing(zonaAnverso) Then
                If zonaAnverso.Izda > 0 OrElse zonaAnverso.Alto > 0 _
                   OrElse zonaAnverso.Arriba > 0 OrElse zonaAnverso.Ancho > 0 Then
                    'El reconocimiento se hace sobre el área seleccionada
                    respuesta = barReader.scan(Me.ImageIDOriginal, TipoCodigoBarras, zonaAnverso.Izda, zonaAnverso.Arriba, zonaAnverso.Ancho, zonaAnverso.Alto)
                Else
                    'El reconocimiento se hace sobre la imágen original
                    respuesta = barReader.scan(Me.ImageIDOriginal, TipoCodigoBarras)
                End If
            Else
                'El reconocimiento se hace sobre la imágen original
                respuesta = barReader.scan(Me.ImageIDOriginal, TipoCodigoBarras)
            End If

            ' No barcode found is not an error: Codigo stays Correcto, only Texto is set, and
            ' ResultadoCodigoBarras is left untouched.
            If respuesta.Count = 0 Then
                oRes.Texto = "No se ha podido leer ningún código de Barras del tipo indicado"
                Return oRes
            End If

            ' Only the first response's Error flag is checked.
            If respuesta.Item(0).Error = True Then
                oRes.Codigo = EResultado.ErrorCodigoBarras
                oRes.Texto = respuesta.Item(0).ErrorMessage
                Return oRes
            End If

            '********************************************************************************************************
            'si se está procesando la cara B, los códigos de barras se añaden a los códigos que ya tenga almacenados
            'Esto lo hacemos porque en algunos casos por ejemplo en el carnet de residencia y el pasaporte, en un
            'lado viene el código de barras en un formato y en el otro en otro distinto, asi que necesitamos tener todos
            '********************************************************************************************************
            If Me.ProcesarCaraB = True AndAlso ResDocIdentidad.ResultadoCodigoBarras IsNot Nothing Then
                ' On face B the new codes are appended to those of face A, so both faces stay
                ' available. If there is no list yet, the face B codes replace it.
                For Each respNuevoCB As IBarcodeResponse In respuesta
                    ResDocIdentidad.ResultadoCodigoBarras.Add(respNuevoCB)
                Next
            Else
                'Grabamos el resultado como única información respecto a código de barras
                ResDocIdentidad.ResultadoCodigoBarras = respuesta
            End If

            Call RellenarCampos(respuesta)

        Catch ex As Exception
            oRes.Codigo = EResultado.General
            oRes.Texto = ex.Message
        End Try

        Return oRes
    End Function

    Private Sub RellenarCampos(ByVal respuesta As List(Of IBarcodeResponse))
        '*******************************************************************
        'Grabamos los valores en el objeto, en el caso de haber detectado 
        'menos lineas que las que había, concretamente que habia en AutoIt
        'revisar la lectura ActiveX
        '*******************************************************************
        Dim Valores() As String
        Valores = respuesta.Item(0).Value.Split(" ")

        '*******************************************************************
        'Lo primero es asignar el número de documento, ya que se usa para 
        'registrar las imágenes en el log.
        '*******************************************************************
        If String.IsNullOrEmpty(ResDocIdentidad.NumeroDocumento) Then
            ' Only filled when empty, so a number from face A is not replaced by face B. It is the
            ' text before the first space, e.g. "12345 ABC" gives "12345".
            ResDocIdentidad.NumeroDocumento = Valores(0)
        End If

        If Me.ProcesarCaraB = False Then
            ' Face A replaces the notes and face B appends to them. Each code then adds "Código
            ' Nº: n", a new line, its value and another new line.
            ResDocIdentidad.Observaciones = "Número de Códigos de Barras Anverso: " & respuesta.Count.ToString
        Else
            ResDocIdentidad.Observaciones = ResDocIdentidad.Observaciones & "Número de Códigos de Barras Reverso: " & respuesta.Count.ToString
        End If


        Dim Contador As Integer
        Contador = 1
        ResDocIdentidad.Observaciones = ResDocIdentidad.Observaciones & Environment.NewLine

        For Each resp As IBarcodeResponse In respuesta
            ResDocIdentidad.Observaciones = ResDocIdentidad.Observaciones & "Código Nº: " & Contador.ToString _
                                                    & Environment.NewLine & resp.Value & Environment.NewLine
            Contador = Contador + 1
        Next

    End Sub

    ''' <summary>
    ''' Any type not listed falls back to 1D.
    ''' </summary>
    Private Sub AsignarTipoCodigoBarrasConTipoDoc()
        Select Case ResDocIdentidad.TipoDeDocumento
            Case ntnTipoDocumento.CodigoBarras1D
                TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_1D_Barcode
            Case ntnTipoDocumento.CodigoBarrasDataMatrix
                TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_DataMatrix
            Case ntnTipoDocumento.CodigoBarrasPDF417
                TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_PDF417
            Case ntnTipoDocumento.CodigoBarrasQR
                TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_QRCode
            Case Else
                TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_1D_Barcode
        End Select
    End Sub

    ''' <summary>
    ''' Any barcode type not listed marks the document as NoEsDocumentodeIdentidad.
    ''' </summary>
    Private Sub AsignarTipoDocConTipoCodigoBarras()
        Select Case TipoCodigoBarras
            Case EnumBarcodeType.Enum_BarcodeType_1D_Barcode
                ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.CodigoBarras1D
            Case EnumBarcodeType.Enum_BarcodeType_DataMatrix
                ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.CodigoBarrasDataMatrix
            Case EnumBarcodeType.Enum_BarcodeType_PDF417
                ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.CodigoBarrasPDF417
            Case EnumBarcodeType.Enum_BarcodeType_QRCode
                ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.CodigoBarrasQR
            Case Else
                ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.NoEsDocumentodeIdentidad
        End Select
    End Sub

    ''' <summary>
    ''' Tries 1D, QR, PDF417 and DataMatrix in that order, and the first type that reads wins.
    ''' TipoCodigoBarras is left at the last type tried, and errors end up as
    ''' NoEsDocumentodeIdentidad.
    ''' </summary>
    Public Function DetectarTipoCodBarras() As ntnTipoDocumento
        Dim TipoDeDocumento As ntnTipoDocumento
        TipoDeDocumento = ntnTipoDocumento.NoEsDocumentodeIdentidad

        Try

            If Me.ImageIDOriginal = 0 Then
                Return TipoDeDocumento
            End If

            '*******************************************************************************
            'Por defuecto leemos en primer lugar el 1D, si encontramos alguno, devemnos 
            'el tipo de documento y ya no seguimos intentando más tipos
            '*******************************************************************************
            TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_1D_Barcode
            TipoDeDocumento = DetectarTipoDoc()
            If TipoDeDocumento <> ntnTipoDocumento.NoEsDocumentodeIdentidad Then Return TipoDeDocumento


            '*******************************************************************************
            'Leemos en caso de que hubiera un QRCODE
            '*******************************************************************************
            TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_QRCode
            TipoDeDocumento = DetectarTipoDoc()
            If TipoDeDocumento <> ntnTipoDocumento.NoEsDocumentodeIdentidad Then Return TipoDeDocumento

            '********************************************************************************************
            'Leemos en el caso del pasaporte, que es bastante fácil confudirlo con un código de barras 1D
            '*********************************************************************************************
            TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_PDF417
            TipoDeDocumento = DetectarTipoDoc()
            If TipoDeDocumento <> ntnTipoDocumento.NoEsDocumentodeIdentidad Then Return TipoDeDocumento

            '*************************************
            'Leemos en el caso de que hubiera un DATAMATRIX
            '**********************************************
            TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_DataMatrix
            TipoDeDocumento = DetectarTipoDoc()
            If TipoDeDocumento <> ntnTipoDocumento.NoEsDocumentodeIdentidad Then Return TipoDeDocumento


        Catch ex As Exception

        End Try

        Return TipoDeDocumento
    End Function

    Private Function DetectarTipoDoc() As ntnTipoDocumento

        Dim TipoDeDocumento As ntnTipoDocumento
        TipoDeDocumento = ntnTipoDocumento.NoEsDocumentodeIdentidad

        Try
            '*****************************************
            'inicio el código de barras
            '**********************************************
            Dim barReader As IBarCodeReader
            barReader = New ntnBarcode().ObtenerLector()

            Dim zonaAnverso As ZonaImagen
            If Me.ProcesarCaraB = False Then
                zonaAnverso = glAsignarZonaimagen_Anverso
            Else
                zonaAnverso = glAsignarZonaimagen_Reverso
            End If

            barReader.ResetCoords()
            ' Detection scans in FastWithoutZone, while ObtenerDatos uses FastWithZone.
            barReader.ScanMode = EnumScanMode.FastWithoutZone


            If TipoCodigoBarras = EnumBarcodeType.Enum_BarcodeType_1D_Barcode Then
                ' The reader is created anew on every call, so excluding Code 39 Extended only
                ' affects this detection scan, not ObtenerDatos.
                barReader.Disable1DBarcodeSubtype(EnumBarcode1DFormat.Enum_Barcode_1D_Format_CODE_39_EXTENDED)
            End If

            Dim respuesta As List(Of IBarcodeResponse)

            'En primer lugar seleccionamos el área de la imagen para hacer el reconocimiento
            If Not IsNothing(zonaAnverso) Then
                If zonaAnverso.Izda > 0 OrElse zonaAnverso.Alto > 0 _
                   OrElse zonaAnverso.Arriba > 0 OrElse zonaAnverso.Ancho > 0 Then
                    'El reconocimiento se hace sobre el área seleccionada
                    respuesta = barReader.scan(Me.ImageIDOriginal, TipoCodigoBarras, zonaAnverso.Izda, zonaAnverso.Arriba, zonaAnverso.Ancho, zonaAnverso.Alto)
                Else
                    'El reconocimiento se hace sobre la imágen original
                    respuesta = barReader.scan(Me.ImageIDOriginal, TipoCodigoBarras)
                End If
            Else
                'El reconocimiento se hace sobre la imágen original
                respuesta = barReader.scan(Me.ImageIDOriginal, TipoCodigoBarras)
            End If

            If respuesta.Count = 0 Then
                Return TipoDeDocumento
            End If

            If respuesta.Item(0).Error = True Then
               Return TipoDeDocumento
            End If

            Call AsignarTipoDocConTipoCodigoBarras()

            ' Detection writes the found type into ResDocIdentidad.TipoDeDocumento, which
            ' ObtenerDatos later maps back to the barcode type.
            Return ResDocIdentidad.TipoDeDocumento

        Catch ex As Exception

        End Try

        Return TipoDeDocumento
    End Function

End Class
''' <summary>
''' Crea la instancia del código de barras
''' </summary>
Friend Class ntnBarcode

    ''' <summary>
    ''' Tries the factory first and then the COM ProgID. Returns Nothing when both fail, and the
    ''' factory error is not kept.
    ''' </summary>
    Public Function ObtenerLector() As BarcodeReader.Interfaces.IBarCodeReader
        Dim oBarReader As BarcodeReader.Interfaces.IBarCodeReader
        Dim BarReaderFactory As BarcodeReader.Interfaces.BarcodeReaderFactory = New BarcodeReader.Interfaces.BarcodeReaderFactory
        Try
            oBarReader = BarReaderFactory.CreateBarcodeReader()
        Catch ex As Exception

        End Try

        Try
            If IsNothing(oBarReader) Then
                oBarReader = CreateObject("Lorvivex.BarcodeReader.BarcodeReader")
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return oBarReader
    End Function
End Class

Friend Class Obtener_Colombiano_Pdf417

    Public ResDocIdentidad As ntnDocumentoIdentidad
    Public ImageIDOriginal As Integer
    Public Function Obtener_Datos_Colombiano_CaraB() As Resultado

        Dim oRes As New Resultado
        oRes.Codigo = EResultado.Correcto
        Dim Valor As String = ""

        Try

            If Me.ImageIDOriginal = 0 Then
                oRes.Codigo = EResultado.ErrorImagen
                Return oRes
            End If


            'Asignamos el ROI a la zona del PDF417.

            '(GdPicture 9) lo hemos asignado a partir de la cabecera de GdPicture
            Dim BarcodeSizeRight As Integer
            Dim BarcodeSizeTop As Integer

            BarcodeSizeRight = 45
            ' Example: an image 1000 high gives Int(1000 / 3.3) = 303, so the top is 606. The ROI
            ' then starts at x = 10 and is the width less 45 wide and 1000 - 606 - 10 = 384 high,
            ' covering the lower part where the PDF417 sits.
            BarcodeSizeTop = CInt(2 * Int(oGdPictureImaging.GetHeight(Me.ImageIDOriginal) / 3.3))

            oGdPictureImaging.SetROI(10, BarcodeSizeTop, oGdPictureImaging.GetWidth(Me.ImageIDOriginal) - BarcodeSizeRight,
                                     oGdPictureImaging.GetHeight(Me.ImageIDOriginal) - BarcodeSizeTop - 10)

            Dim ScanMode As GdPicture9.BarcodePDF417ReaderScanMode
            ScanMode = GdPicture9.BarcodePDF417ReaderScanMode.BestQuality

            'y buscamos el código de barras
            oGdPictureImaging.BarcodePDF417ReaderDoScan(Me.ImageIDOriginal, ScanMode, 1)

            '*************************************************************
            'Arrancamos con los distintos intentos de detección
            '*************************************************************

            'obtenemos como mucho la primera linea
            If oGdPictureImaging.BarcodePDF417ReaderGetBarcodeCount > 0 Then

                ' The reader index starts at 1. Only the first value is used, and if it is empty
                ' the result is ErrorOCR.
                For i As Integer = 1 To oGdPictureImaging.BarcodePDF417ReaderGetBarcodeCount
                    Valor = oGdPictureImaging.BarcodePDF417ReaderGetBarcodeValue(i)

                    If i = 1 Then
                        If String.IsNullOrEmpty(Valor) = True Then
                            oRes.Codigo = EResultado.ErrorOCR
                            Exit For
                        End If

                        Call RellenarCampos(Valor)
                    End If
                Next
            End If

        Catch ex As Exception
            oRes.Codigo = EResultado.General
            oRes.Texto = ex.Message
        End Try

        ' The ROI and the PDF417 results are cleared so the next use of the shared
        ' oGdPictureImaging does not inherit them.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.BarcodePDF417ReaderClear()
        Return oRes
    End Function

    Public Sub RellenarCampos(strValue As String)

        ' Fixed-width layout; shorter text fills nothing and reports no error. Offsets: 48-57
        ' number, 58-77 first surname, 78-98 second surname, 99-148 given names, 151 sex, 152-159
        ' birth date as yyyymmdd.
        If strValue.Length >= 165 Then

            '*****************************************************************
            'Composición del documento
            '*****************************************************************
            'linea 1:
            '   Cedula
            'apellido 1ºs
            'pais
            ResDocIdentidad.NumeroDocumento = strValue.Substring(48, 10)
            ' Every field read from the barcode is given confidence 100.
            ResDocIdentidad.NumeroDocumentoConfianza = 100

            ResDocIdentidad.NombreApellidoPrimero = strValue.Substring(58, 20).Trim
            ResDocIdentidad.NombreApellidoPrimeroConfianza = 100
            ResDocIdentidad.NombreApellidoPrimeroBis = ResDocIdentidad.NombreApellidoPrimero

            ResDocIdentidad.NombreApellidoSegundo = strValue.Substring(78, 21).Trim
            ResDocIdentidad.NombreApellidoSegundoConfianza = 100
            ResDocIdentidad.NombreApellidoSegundoBis = ResDocIdentidad.NombreApellidoSegundo

            Dim ArrayPalabras() As String
            ResDocIdentidad.NombrePropio = strValue.Substring(99, 50).Trim

            ' Given names are rebuilt with one space between the words kept by
            ' LimpiarLineasNulasArray, e.g. "JUAN  CARLOS" becomes "JUAN CARLOS".
            ArrayPalabras = Split(ResDocIdentidad.NombrePropio, " ")
            ArrayPalabras = LimpiarLineasNulasArray(ArrayPalabras)

            ResDocIdentidad.NombrePropio = ""
            'Volvemos a sacar los nombres propios
            For i As Integer = 0 To ArrayPalabras.GetUpperBound(0)
                ResDocIdentidad.NombrePropio = ResDocIdentidad.NombrePropio & " " & ArrayPalabras(i)
            Next

            ResDocIdentidad.NombrePropio = ResDocIdentidad.NombrePropio.Trim

            ResDocIdentidad.NombrePropioConfianza = 100

            ResDocIdentidad.SexoOCRB = strValue.Substring(151, 1)

            ' Any value other than "F", including a blank, becomes Masculino.
            If ResDocIdentidad.SexoOCRB = "F" Then
                ResDocIdentidad.Sexo = ntnSexo.Femenino
            Else
                ResDocIdentidad.Sexo = ntnSexo.Masculino
            End If

            ResDocIdentidad.SexoConfianza = 100

            '// Año y fecha de  nacimiento
            Dim strTmpAux As String
            strTmpAux = ""

            ' Rebuilt as dd/mm/yyyy, e.g. "19850723" becomes "23/07/1985". IsDate follows the
            ' current culture, and when it fails FechaNacimiento keeps its previous value.
            strTmpAux = strValue.Substring(158, 2) & "/" & _
                        strValue.Substring(156, 2) & "/" & _
                        strValue.Substring(152, 4)

            If IsDate(strTmpAux) Then
                ResDocIdentidad.FechaNacimiento = strTmpAux
                ResDocIdentidad.FechaNacimientoConfianza = 100
            End If

            '//Nacionalidad del documento
            ResDocIdentidad.CodigoPais = "COL"
            ResDocIdentidad.Nacion = "COLOMBIA"
            ResDocIdentidad.CodigoPaisConfianza = 100

        End If

    End Sub

End Class
