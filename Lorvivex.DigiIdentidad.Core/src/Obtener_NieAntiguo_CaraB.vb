Imports GdPicture9
Imports Lorvivex.ImageUtilities.Interfaces

Friend Class Obtener_NieAntiguo_CaraB
	'Objetos compartidos con otros módulos, array OCR, Resultado y ntnDocuemnto
	Private ImageOriginalColor As Int32
	Private ImageRecortadaAreaICAO_O_Completa As Int32
	Private arrOCR() As String
	Private intCorregirDocTipoCorrecion As Short

	'Objetos particulares de esta clase
	Private imageid3 As Int32 = 0
	''' <summary>
	''' The caller must assign this before calling Obtener_Datos_NieAntiguo_CaraB, because every
	''' reading is written into it or merged into it.
	''' </summary>
	Public ResDocIdentidad As ntnDocumentoIdentidad
	Private SegundoDocIdentidad As ntnDocumentoIdentidad
	Private NumeroDNICorrecto As Boolean
	Private TerceroIcaoOscuro As Boolean = True

	Private nTop As Int32 = 0
	Private nLeft As Int32 = 0
	Private nWidth As Int32 = 0
	Private nHeight As Int32 = 0
	Private ValorContraste As Int32 = 10
	Private EsCompleta As Boolean = False
	Private vHacerCorreccion As Boolean


	''' <summary>
	''' Obtienes los datos de nie antiguo de cara b
	''' </summary>
	''' <param name="ImageIDCaraB"></param>
	''' <returns></returns>
	Public Function Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraB As Int32) As Resultado

		'Inicializar variables y objetos compartidos

		Dim resParcial As New Resultado
		resParcial.Codigo = EResultado.Correcto
		intCorregirDocTipoCorrecion = 0

		Try
			'Comprobar que llega alguna imagen
			If IsNothing(ImageIDCaraB) = True OrElse ImageIDCaraB = Nothing Then
				resParcial.Codigo = EResultado.ErrorImagen
				resParcial.Texto = "No ha pasado ninguna imagen del reverso de un eDNI, para ser leída por OCR en la función Obtener_Datos_NieAntiguo_CaraB"
				Return resParcial
			End If
			ImageOriginalColor = ImageIDCaraB

			resParcial = ObtenerImagenAreaICAO()
			If resParcial.Codigo <> EResultado.Correcto Then

				'Si no se puede cortar la zona ICAO cogemos la imagen completa del RB
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
				' When the crop fails, the whole side B image is read instead. EsCompleta makes
				' every later pass use HacerOcrCompleto, whose character set also allows "(" and
				' ")".
				ImageRecortadaAreaICAO_O_Completa = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
				EsCompleta = True
			End If

			'Haces proceso y validaciones de la primera segmentada
			resParcial = ProcesarPrimeroSegmentado()

			'Liberar objetos
			ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(imageid3)
			imageid3 = 0
			'Probar si el proceso de la primera segmentada ha dado resultados válidos
			If resParcial.Codigo <> EResultado.Correcto Then
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
				Return resParcial
			End If

			'Si llega hasta aquí entonces validar si hay que hacer segunda lectura, o devolver datos,
			'o hacer el proceso de reconstrucción 
			If intCorregirDocTipoCorrecion = 0 Then
				'Resultado Correcto
				'liberar objetos GDPicture y salir
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
				Return resParcial
			ElseIf intCorregirDocTipoCorrecion = 11 Then
				resParcial.Codigo = EResultado.ImagenVolteada
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
				Return resParcial
			End If


			'Primera lectura incompleta,
			DebugPrintDatos("eDNI Primera Lectura")

			' The codes come from ValidarPrimeroSegmentado and ValidarSegundos_DatosICAO. 1 means
			' more than 3 ICAO lines, 2 a weak document number, 3 a missing or weak date, 4
			' missing or weak names, 5 no OCR lines and 6 fewer than 3 ICAO lines. Code 11 was
			' already handled above.
			Select Case intCorregirDocTipoCorrecion
				Case Is < 5
					' Segunda pasada primera imagen con la misma OCR
					' Proceso de Tratamiento de imagen 
					' 	Primer 		Obtener imagen color
					'				Clonar area ICAO y tratamiento
					'				Hacer OCR y Procesar datos
					'				Segundo Proceso 	
					'									Binarizar otra imagen area ICAO y hacer OCR
					'									Procesar datos 
					'				Primer		Comprobar si hay más información  
					'									Grabar la más importante
					ValorContraste = 10
					resParcial = ProcesarSegundoICAO()

				' Setting EsCompleta here is never undone, so the contrast 40 and 150 passes below
				' also run full OCR.
				Case 5
					' Segunda pasada primera imagen con OCR completa y la misma información
					EsCompleta = True
					ValorContraste = 10
					resParcial = ProcesarSegundoICAO()

				Case 6
					' Tercera pasada primera imagen con OCR completa y la misma información
					ValorContraste = 180
					resParcial = ProcesarSegundoICAO()

			End Select

			'Probar si el proceso de la primera segmentada ha dado resultados válidos
			If resParcial.Codigo <> EResultado.Correcto Then
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(imageid3)
				Return resParcial
			End If

			' This resets intCorregirDocTipoCorrecion to 0 and recomputes it from the merged
			' fields. It decides whether the contrast 40 pass below runs.
			ValidarSegundos_DatosICAO()

			'llega a primer chequeo y si no hay datos completos hay que leer segunda imagen 
			'Hay que comprobar si no hay datos correctos
			If intCorregirDocTipoCorrecion > 0 Then
				' Segunda pasada segunda imagen
				ValorContraste = 40
				resParcial = ProcesarSegundoICAO()
				If resParcial.Codigo <> EResultado.Correcto Then
					ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
					ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(imageid3)
					Return resParcial
				End If
			End If

			' This pass runs whatever the correction code is, whenever the merged document number
			' is still below 90 confidence.
			If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
				ValorContraste = 150
				ProcesarSegundoICAO()
				DebugPrintDatos("eDNI Tercera Lectura")
			End If

		Catch ex As Exception
			resParcial.Codigo = EResultado.ErrorOCR
			resParcial.Texto = ex.Message
		End Try
		' This cleanup also runs after an exception, because the Catch block swallows it. The ROI
		' is reset so later GdPicture calls work on the whole image.
		ModComponenteGdPicture.oGdPictureImaging.ResetROI()
		ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
		ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(imageid3)
		Return resParcial
	End Function

	''' <summary>
	''' Recorta de la imagen original el área inferior donde está la zona ICAO
	''' </summary>
	Public Function ObtenerImagenAreaICAO() As Resultado

		'Inicializar variables y objetos compartidos
		Dim resImagen As New Resultado
		resImagen.Codigo = EResultado.Correcto

		'
		' 	Primer 		Obtener imagen color
		'				Clonar area ICAO y tratamiento
		nTop = ModComponenteGdPicture.oGdPictureImaging.GetHeight(ImageOriginalColor)
		' The crop keeps the lower 40% of the image as the ICAO area. For example, height 1000
		' gives nTop = 1000 - 400 = 600 and nHeight = 1000 - 600 - 5 = 395. Left and right margins
		' of a few pixels are trimmed as well.
		nTop = nTop - Int(nTop / 2.5)
		nHeight = ModComponenteGdPicture.oGdPictureImaging.GetHeight(ImageOriginalColor) - nTop - 5
		nLeft = 5
		nWidth = ModComponenteGdPicture.oGdPictureImaging.GetWidth(ImageOriginalColor) - 7

		ImageRecortadaAreaICAO_O_Completa = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImageArea(ImageOriginalColor, nLeft, nTop, nWidth, nHeight)

		' GetStat reports the status of the last GdPicture call, so it must be checked straight
		' after the clone.
		If ModComponenteGdPicture.oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
			resImagen.Codigo = EResultado.ErrorImagen
			Return resImagen
		End If
		Return resImagen
	End Function

	'
	'#Region "Reverso - Segmentar ICAO Leer OCR "
	''' <summary>
	'''Proceso y validaciones de la primera segmentada
	''' </summary>
	Private Function ProcesarPrimeroSegmentado() As Resultado
		' aquí debe hacer las validaciones oportunas, en el caso de segmentado es distinto a la segunda 
		' pasada
		Dim resProcesoPrimero As New Resultado
		resProcesoPrimero.Codigo = EResultado.Correcto

		' 	Primer 		Obtener imagen color
		resProcesoPrimero = BinarizarPrimeroSegmentado()
		If resProcesoPrimero.Codigo <> EResultado.Correcto Then Return resProcesoPrimero

		If EsCompleta Then
			resProcesoPrimero = HacerOcrCompleto()
		Else
			resProcesoPrimero = HacerOcrSoloICAO()
		End If

		If resProcesoPrimero.Codigo <> EResultado.Correcto Then Return resProcesoPrimero

		resProcesoPrimero = ValidarPrimeroSegmentado()

		Return resProcesoPrimero

	End Function

	Private Function BinarizarPrimeroSegmentado() As Resultado
		Dim resAreaICAO As New Resultado
		resAreaICAO.Codigo = EResultado.Correcto

		'Clonar imagen y Desjuegar
		imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
		If ModComponenteGdPicture.oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
			resAreaICAO.Codigo = EResultado.ErrorImagen
			Return resAreaICAO
		End If

		' Tratar imagen de la primera manera
		ModComponenteGdPicture.oGdPictureImaging.ResetROI()
		' The image is binarized first and deskewed afterwards, on the binary copy.
		' ImageRecortadaAreaICAO_O_Completa itself stays untouched for later passes.
		ModComponenteGdPicture.oGdPictureImaging.FxBlackNWhite(imageid3, CType(1, BitonalReduction))
		ModComponenteGdPicture.oGdPictureImaging.AutoDeskew(imageid3)

		Return resAreaICAO
	End Function

	Private Function ValidarPrimeroSegmentado() As Resultado
		Dim resPrimeroSegmentado As New Resultado
		resPrimeroSegmentado.Codigo = EResultado.Correcto
		Dim objNieObtenerDatos As Class_NIEObtenerDatos
		' Iniciar la variable
		intCorregirDocTipoCorrecion = 0
		objNieObtenerDatos = New Class_NIEObtenerDatos(ResDocIdentidad)
		' Si no hay OCR del Icao forzar la prueba 
		If arrOCR Is Nothing Then
			' No OCR lines forces case 5, a retry with full-image OCR.
			intCorregirDocTipoCorrecion = 5
			Return resPrimeroSegmentado
		End If

		' An upside-down card stops all extraction; the caller gets ImagenVolteada.
		If EstaVolteado180Grados(arrOCR) Then
			intCorregirDocTipoCorrecion = 11
			Return resPrimeroSegmentado
		End If

		'Obtenemos los datos del ICAO y de las otras líneas que haya dado (Idiopatas)
		'Para los dos segmentados es distinto validar si hay datos en el primero, porque depende si
		' Se hizo con el ocr completo
		'Cuando NumeroLineasIcao_NIE es distinto de 3 significa que algo va mal
		If objNieObtenerDatos.NumeroLineasIcao_NIE(arrOCR) < 3 Then
			' With fewer than 3 ICAO lines, extraction still goes ahead with whatever lines exist.
			intCorregirDocTipoCorrecion = 6
		End If

		' With more than 3 lines, the rows were not split correctly, so nothing is extracted from
		' this reading.
		If objNieObtenerDatos.NumeroLineasIcao_NIE(arrOCR) > 3 Then
			' Si esto pasa significa que el primer segmentado ha dado más de 1 array, portanto no ha sido capaz
			' Detectar bien los renglones 
			' Error muy mínimo de número y líneas sin detectar 
			' Salir de aquí y forzar la primera prueba
			intCorregirDocTipoCorrecion = 1
			Return resPrimeroSegmentado
		End If

		'No usar  la OCR molesta solo usar las líneas OCR
		resPrimeroSegmentado = objNieObtenerDatos.ObtenerDatos_NIEB(arrOCR)
		If resPrimeroSegmentado.Codigo <> EResultado.Correcto Then Return resPrimeroSegmentado

		' Llamada de tomar tomaDecisiones de Extranjeros
		Dim objTomaDecisiones = New Class_ExtranjTomaDecisiones(ResDocIdentidad)
		resPrimeroSegmentado = objTomaDecisiones.TomaDecisiones()

		' This overwrites the code set above with one based on field confidences.
		ValidarSegundos_DatosICAO()

		Return resPrimeroSegmentado
	End Function

	Private Function HacerOcrCompleto() As Resultado
		Dim resOCR As New Resultado
		resOCR.Codigo = EResultado.Correcto

		ReDim arrOCR(0)
		Dim strOCRCadena As String = String.Empty
		resOCR = ModOCR.OCRDoc(imageid3, strOCRCadena, 2, 16, 45, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿()", CType(0, OCRContext), 0)
		arrOCR = strOCRCadena.Split(vbCr)


		arrOCR = ModFuncionesCadenas.LimpiarArrayOCR_eDniB(arrOCR)
		DebugPrintOCR("OCR Completo")
		Return resOCR
	End Function

	''' <summary>
	''' Hace el OCR reverso para la opción ICAO
	''' </summary>
	''' <returns></returns>
	Private Function HacerOcrSoloICAO() As Resultado
		Dim resOCR As New Resultado
		resOCR.Codigo = EResultado.Correcto
		Dim strOCRCadena As String = String.Empty
		resOCR = ModOCR.OCRDoc(imageid3, strOCRCadena, 2, 16, 45, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", CType(0, OCRContext), 0)
		arrOCR = strOCRCadena.Split(vbCr)
		arrOCR = ModFuncionesCadenas.LimpiarArrayOCR_eDniB(arrOCR)

		DebugPrintOCR("OCR ICAO")
		Return resOCR
	End Function

	''' <summary>
	''' Hace el OCR reverso para la parte superior de datos personales
	''' </summary>
	Private Function HacerOcrSoloDatos() As Resultado
		Dim resOCR As New Resultado
		resOCR.Codigo = EResultado.Correcto

		Dim strOCRDATOS As String = String.Empty
		Dim arrOCRDATOS() As String
		resOCR = ModOCR.OCRDoc(imageid3, strOCRDATOS, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿Í()", CType(0, OCRContext), 0)
		arrOCRDATOS = strOCRDATOS.Split(vbCr)
		arrOCRDATOS = ModFuncionesCadenas.LimpiarArrayOCR_eDniB(arrOCRDATOS)
		' These lines are added to the existing ICAO lines rather than replacing them.
		arrOCR = ModFuncionesCadenas.AnnadirArrayOCRLineasICAO_DniB(arrOCR, arrOCRDATOS)

		DebugPrintOCR("OCR DATOS")
		Return resOCR
	End Function
	' ------- Hacer OCR Idiopatas -------
	''' <summary>
	''' Hacer OCR del lugar de nacimiento del nie incluido el guión
	''' </summary>
	''' <returns></returns>
	Private Function HacerOcrSoloDatosConGuion() As Resultado

		Dim resOCR As New Resultado
		resOCR.Codigo = EResultado.Correcto
		Dim strOCRDATOSGuion As String = String.Empty
		resOCR = ModOCR.OCRDoc(imageid3, strOCRDATOSGuion, 2, 3, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿Í()-", CType(0, OCRContext), 0)
		' Unlike HacerOcrSoloDatos, this replaces arrOCR with the new lines. The character set
		' adds "-".
		arrOCR = strOCRDATOSGuion.Split(vbCr)
		arrOCR = ModFuncionesCadenas.LimpiarArrayOCR_eDniB(arrOCR)

		DebugPrintOCR("OCR lUGAR DE NACIMIENTO")
		Return resOCR
	End Function


#Region "   Reverso - Segmentar ICAO Leer OCR y datos (resto)  "
	''' <summary>
	'''Proceso y validaciones de la segunda pasada completa(con ambos segmentos)
	''' </summary>
	Private Function ProcesarSegundoICAO() As Resultado

		Dim resSegundoSegmentadoICAO As New Resultado
		resSegundoSegmentadoICAO.Codigo = EResultado.Correcto

		'Clonar e Iniciar imagen 
		' 	Segundo Proceso 	
		'									Binarizar otra imagen area ICAO y hacer OCR
		'									Procesar datos 	
		resSegundoSegmentadoICAO = BinarizarSegundoICAO()
		If resSegundoSegmentadoICAO.Codigo <> EResultado.Correcto Then Return resSegundoSegmentadoICAO

		If EsCompleta Then
			resSegundoSegmentadoICAO = HacerOcrCompleto()
		Else
			resSegundoSegmentadoICAO = HacerOcrSoloICAO()
		End If

		If resSegundoSegmentadoICAO.Codigo <> EResultado.Correcto Then Return resSegundoSegmentadoICAO

		'Una vez obtenidos los datos del ICAO (puede ser que todavía tengamos que ver con qué quedarnos
		'si ya teníamos datos de la primera pasada
		If Not IsNothing(arrOCR) AndAlso arrOCR.Length >= 1 Then
			' A fresh object on every pass keeps one pass's fields from leaking into the next
			' comparison.
			SegundoDocIdentidad = New ntnDocumentoIdentidad
			Dim objNieObtenerDatos = New Class_NIEObtenerDatos(SegundoDocIdentidad)
			resSegundoSegmentadoICAO = objNieObtenerDatos.ObtenerDatos_NIEB(arrOCR)

			Dim objTomaDecisiones = New Class_ExtranjTomaDecisiones(SegundoDocIdentidad)
			objTomaDecisiones.DecidirEntreNumerosNIE()
			objTomaDecisiones.AsignarNumeroSoporteConfianzaNIE()
			'llamar a la función que nos decida cuál queda con la correspondiente OCR
			DecidirMejoresCamposICAO()

		Else
			resSegundoSegmentadoICAO.Codigo = EResultado.ErrorOCR
		End If

		Return resSegundoSegmentadoICAO
	End Function

	''' <summary>
	''' Obtiene imagen reverso del área de la zona icao con tratamiento de contraste
	''' </summary>
	''' <returns></returns>
	Private Function BinarizarSegundoICAO() As Resultado

		Dim resBinarizarSegundoICAO As New Resultado
		resBinarizarSegundoICAO.Codigo = EResultado.Correcto

		'Clonar imagen, Contraste y Desjuegar
		If imageid3 <> 0 Then ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(imageid3)
		imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
		If ModComponenteGdPicture.oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
			resBinarizarSegundoICAO.Codigo = EResultado.ErrorImagen
			Return resBinarizarSegundoICAO
		End If
		ModComponenteGdPicture.oGdPictureImaging.ResetROI()
		' Contrast is applied before binarizing, so ValorContraste (10, 40, 150 or 180) decides
		' which pixels turn black.
		ModComponenteGdPicture.oGdPictureImaging.SetContrast(imageid3, ValorContraste)
		ModComponenteGdPicture.oGdPictureImaging.FxBlackNWhite(imageid3, CType(1, BitonalReduction))
		ModComponenteGdPicture.oGdPictureImaging.AutoDeskew(imageid3)

		Return resBinarizarSegundoICAO
	End Function


#End Region

	''' <summary>
	''' Each field of the new reading can replace the kept one only when the kept confidence is
	''' below its threshold and the values differ. Thresholds differ by field: below 90 for the
	''' given name and birth date, at most 90 for surnames and expiry date, and below 100 for the
	''' document and card numbers.
	''' </summary>
	Private Sub DecidirMejoresCamposICAO()

		Dim ProcesarTomaDecisones As Boolean = False
		Dim objTomaDecisiones = New Class_ExtranjTomaDecisiones(ResDocIdentidad)

		'---------- Número de documento 
		If ResDocIdentidad.NumeroDocumentoConfianza < 100 AndAlso ResDocIdentidad.NumerDocumentoOCRB <> SegundoDocIdentidad.NumerDocumentoOCRB Then
			If Not String.IsNullOrEmpty(SegundoDocIdentidad.NumerDocumentoOCRB) Then
				' Ties go to the new reading. A value is only replaced together with its
				' confidence.
				If ResDocIdentidad.NumeroDocumentoConfianza <= SegundoDocIdentidad.NumeroDocumentoConfianza Then
					ResDocIdentidad.NumeroDocumento = SegundoDocIdentidad.NumeroDocumento
					ResDocIdentidad.NumeroDocumentoConfianza = SegundoDocIdentidad.NumeroDocumentoConfianza
				End If
			End If
		End If

		'---------- Nombre Propio
		' el Nombre siempre se leera correctamente
		If ResDocIdentidad.NombrePropioConfianza < 90 AndAlso ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropioCaraOCRB Then
			' si la primer propridad no tiene datos y la segunda tiene los quedamos con este dato
			If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) Then
				ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropioCaraOCRB
				DecidirNombrePropio(ResDocIdentidad)
			ElseIf Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioCaraOCRB) Then
				If ModFuncionesCadenas.EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioCaraOCRB) Then
					ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropioCaraOCRB
					DecidirNombrePropio(ResDocIdentidad)
				End If
			End If
		End If

		'------------- Apellido primero 
		If ResDocIdentidad.NombreApellidoPrimeroConfianza <= 90 AndAlso ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroOCRB Then
			If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) Then
				ResDocIdentidad.NombreApellidoPrimeroOCRB = SegundoDocIdentidad.NombreApellidoPrimeroOCRB
				' When only one side is processed, the alternative surname is cleared before
				' deciding.
				If ModProcesarDocumentos.ProcesarUnaSolaCara Then
					ResDocIdentidad.NombreApellidoPrimeroBis = String.Empty
				End If
				DecidirApellidoPrimero(ResDocIdentidad)
			ElseIf Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroOCRB) Then
				If ModFuncionesCadenas.EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimeroOCRB) Then
					ResDocIdentidad.NombreApellidoPrimeroOCRB = SegundoDocIdentidad.NombreApellidoPrimeroOCRB
					If ModProcesarDocumentos.ProcesarUnaSolaCara Then
						ResDocIdentidad.NombreApellidoPrimeroBis = String.Empty
					End If
					DecidirApellidoPrimero(ResDocIdentidad)
				End If
			End If
		End If
		'------------- Apellido segundo 
		If ResDocIdentidad.NombreApellidoSegundoConfianza <= 90 AndAlso ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoOCRB Then
			If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoOCRB) Then
				ResDocIdentidad.NombreApellidoSegundoOCRB = SegundoDocIdentidad.NombreApellidoSegundoOCRB
				DecidirApellidoSegundo(ResDocIdentidad)
			ElseIf Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoOCRB) Then
				If ModFuncionesCadenas.EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundoOCRB) Then
					ResDocIdentidad.NombreApellidoSegundoOCRB = SegundoDocIdentidad.NombreApellidoSegundoOCRB
					DecidirApellidoSegundo(ResDocIdentidad)
				End If
			End If
		End If
		'------------- Fecha caducidad  
		If ResDocIdentidad.FechaCaducidadConfianza <= 90 AndAlso ResDocIdentidad.FechaCaducidadOCRB <> SegundoDocIdentidad.FechaCaducidadOCRB AndAlso
			(String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidadOCRB) AndAlso IsDate(ModFuncionesCadenas.DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidadOCRB, True)))) OrElse
			(String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidadOCRB)) Then
			ResDocIdentidad.FechaCaducidadOCRB = SegundoDocIdentidad.FechaCaducidadOCRB
			ModTomaDecisionesFechas.DecidirFechaExpedYCaducidad(ResDocIdentidad)
			ProcesarTomaDecisones = True
		End If
		'------------- Fecha nacimiento  
		If ResDocIdentidad.FechaNacimientoConfianza < 90 AndAlso ResDocIdentidad.FechaNacimientoOCRB <> SegundoDocIdentidad.FechaNacimientoOCRB AndAlso
			(String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoOCRB) AndAlso IsDate(ModFuncionesCadenas.DarFormatoFeccha(SegundoDocIdentidad.FechaNacimientoOCRB, True)))) OrElse
			(String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoOCRB)) Then
			ResDocIdentidad.FechaNacimientoOCRB = SegundoDocIdentidad.FechaNacimientoOCRB
			ModTomaDecisionesFechas.DecidirEntreFechasNacimiento(ResDocIdentidad)
			ProcesarTomaDecisones = True
		End If

		'Si se han modificado, llamar a ArreglarFechaExpConCaducidadyNacimiento
		If ProcesarTomaDecisones Then
			' The issue date is only rebuilt when both final dates parse. That happens for eDNI,
			' or when no issue date is known.
			If Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso IsDate(ResDocIdentidad.FechaCaducidad) AndAlso
				Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso IsDate(ResDocIdentidad.FechaNacimiento) Then
				If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) Then
					ModTomaDecisionesFechas.ArreglarFechaExpConCaducidadyNacimiento(ResDocIdentidad)
				End If
			End If
			' This runs whenever either date was replaced, even when the issue date was not
			' rebuilt.
			ModTomaDecisionesFechas.LimpiarFechasNoValidas(ResDocIdentidad)
		End If


		' Sex is only filled in when empty. An existing reading is never overwritten.
		If ResDocIdentidad.SexoConfianza < 90 AndAlso String.IsNullOrEmpty(ResDocIdentidad.SexoOCRB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoOCRB) Then
			ResDocIdentidad.SexoOCRB = SegundoDocIdentidad.SexoOCRB
			DecidirSexo(ResDocIdentidad)
		End If

		If ResDocIdentidad.NumeroSoporteConfianza < 100 Then
			If Not String.IsNullOrEmpty(SegundoDocIdentidad.NumeroSoporte) Then
				If ResDocIdentidad.NumeroSoporteConfianza <= SegundoDocIdentidad.NumeroSoporteConfianza Then
					ResDocIdentidad.NumeroSoporte = SegundoDocIdentidad.NumeroSoporte
					ResDocIdentidad.NumeroSoporteConfianza = SegundoDocIdentidad.NumeroSoporteConfianza
				End If
			End If
		End If
	End Sub

	Private Sub InicializarCampos_ICAO()
		ResDocIdentidad.NumerDocumentoOCRB = ""
		ResDocIdentidad.NombrePropioCaraOCRB = ""
		ResDocIdentidad.NombreApellidoPrimeroOCRB = ""
		ResDocIdentidad.NombreApellidoSegundoOCRB = ""
		ResDocIdentidad.FechaCaducidadOCRB = ""
		ResDocIdentidad.FechaNacimientoOCRB = ""
		ResDocIdentidad.SexoOCRB = ""
	End Sub

	''' <summary>
	''' Returns False only when the side B number fails the DNI check and either no side A number
	''' exists, or side A also fails and DecidirEntreNumerosNIE leaves confidence at 0.
	''' </summary>
	Private Function ValidarNumeroCorrecto() As Boolean
		'Busca el número mas idóneo y fija el obligatoriedad de la primera cara OCRs
		If Not ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, ResDocIdentidad.NumerDocumentoOCRB) Then
			If String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) Then
				Return False
			ElseIf Not ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, ResDocIdentidad.NumerDocumentoCaraA) Then
				Dim objTomaDecisiones = New Class_ExtranjTomaDecisiones(ResDocIdentidad)
				objTomaDecisiones.DecidirEntreNumerosNIE()
				If ResDocIdentidad.NumeroDocumentoConfianza = Nothing Then
					Return False
				End If
			End If
		End If
		Return True
	End Function
	Private Sub DebugPrintDatos(strTitulo As String)

	End Sub

	Private Sub DebugPrintOCR(strTitulo As String)

	End Sub

	''' <summary>
	''' Realiza una primera validación, a ver si después hay 
	''' que hacer un segundo proceso de una segunda imará
	''' Las validaciones hay q hacerlas con el primer segmentado y con las ocr qué sabemos que son incompletas
	''' </summary>
	''' <returns></returns>
	Private Function ValidarSegundos_DatosICAO() As Resultado

		Dim resReverso As New Resultado With {.Codigo = EResultado.Correcto}

		'Inicializar variaable
		intCorregirDocTipoCorrecion = 0

		' The checks run in priority order and only the first failure is recorded. The number
		' comes first, then expiry, then birth date, then names.
		If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
			intCorregirDocTipoCorrecion = 2
			Return resReverso
		End If

		If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse
		   ResDocIdentidad.FechaCaducidadConfianza < 90 Then
			intCorregirDocTipoCorrecion = 3
			Return resReverso
		End If

		'FECHA NACIMIENTO
		If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse
		   ResDocIdentidad.FechaNacimientoConfianza <= 90 Then
			intCorregirDocTipoCorrecion = 3
			Return resReverso
		End If

		'NOMBRE Y APELLIDO
		If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) Then
			intCorregirDocTipoCorrecion = 4
			Return resReverso
		End If

		If String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) Then
			intCorregirDocTipoCorrecion = 4
			Return resReverso
		End If

		' Names fail on weak confidence only when both are below 50.
		If ResDocIdentidad.NombreApellidoPrimeroConfianza < 50 AndAlso ResDocIdentidad.NombrePropioConfianza < 50 Then
			intCorregirDocTipoCorrecion = 4
			Return resReverso
		End If
		' A given name containing "IVI" with confidence of 50 or less also triggers a retry.
		If ResDocIdentidad.NombrePropio.Contains("IVI") AndAlso ResDocIdentidad.NombrePropioConfianza <= 50 Then
			intCorregirDocTipoCorrecion = 4
			Return resReverso
		End If
		If ResDocIdentidad.NombreApellidoPrimero.Contains("IVI") AndAlso ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50 Then
			intCorregirDocTipoCorrecion = 4
			Return resReverso
		End If
		Return resReverso
	End Function



End Class
