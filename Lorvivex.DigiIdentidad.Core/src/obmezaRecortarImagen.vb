' Crops scanned document images held by the imaging component, each identified by an integer
' handle kept in _ImageId. RecortarCropBorderColor is the main entry point. It first tries corner
' detection through a lazily built IDividir cropper, whose settings come from an optional
' configuration file and global quality values. If that fails, it falls back to cropping borders
' by pixel threshold, accepting a crop only when the result matches known card or cheque sizes in
' centimetres. The size checks pass values through the shared centimetre fields, and the edge
' detectors through the shared rectangle fields, so their calls must follow the order used here.
Imports Lorvivex.DigiIdentidad.DeteccionTipos
Imports Lorvivex.ImageUtilities.Configuracion
Imports dConfigPdi = Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.DigiIdentidad.Core.Configuracion

Public Class ntnRecortarImagen

	''' <summary>
	''' Reused for every scanner-specific fallback; its image handle and side flag are overwritten
	''' before each call.
	''' </summary>
	Dim obmezaRecortarBrotherADS As New obmezaRecortarImagen_BrotherADS
	''' <summary>
	''' Handle of the image being processed. Corner-detection methods replace it with an extracted
	''' image's handle, while border-cropping methods modify the image behind it.
	''' </summary>
	Public _ImageId As Integer = 0

	''' <summary>
	''' Scratch rectangle shared by the Detectar methods and RecortarBorderEsquinas. Each detector
	''' overwrites it, and DetectarBordeInferior reads intWidth as its strip width.
	''' </summary>
	Dim intLeft As Integer = 0
	Dim intTop As Integer = 0
	Dim intWidth As Integer = 0
	Dim intHeight As Integer = 0
	''' <summary>
	''' Longer and shorter side in centimetres, set by TamannoCorrecto or TamannoCorrectoBlanco and
	''' read by every EsTamanno check, so those checks only make sense after one of them has run.
	''' </summary>
	Dim dAnchoCentimetros As Double = 0
	Dim dAltoCentimetros As Double = 0

	''' <summary>
	''' Copied to the scanner-specific cropper before it runs.
	''' </summary>
	Public CaraB As Boolean = False

	''' <summary>
	''' Handles produced by the last extraction.
	''' </summary>
	Public ArrayImagenes() As Integer
	Public ListaEsquinas() As ZonaImagenInches

	Dim _sNombreEscaner As String
	Private _ConfRecortar As dConfigPdi.Config = Nothing
	Private _LibreriaRecorte As IDividir
	''' <summary>
	''' Set by RecortarMultiDocumento_HallandoEsquinas and read only when the configuration is first
	''' built.
	''' </summary>
	Private _CalidadMaxima As Boolean = False

	''' <summary>
	''' Looks the name up only while the cache is null or empty, so an empty result is looked up
	''' again on the next call.
	''' </summary>
	Public Sub ObtenerNombreEscnaer()
		If String.IsNullOrEmpty(_sNombreEscaner) Then
			_sNombreEscaner = Configuracion.Configuracion.GetEscanerNombre()
		End If
	End Sub

	''' <summary>
	''' Built once and cached, so later changes to _CalidadMaxima or the global quality values have
	''' no effect after the first call. It starts from defaults and is replaced by the file contents
	''' only when the file exists.
	''' </summary>
	Public Function ConfiguracionLibreriaRecorte() As dConfigPdi.Config
		If _ConfRecortar Is Nothing Then

			Dim config As New dConfigPdi.Config
			Dim confService As New ConfiguracionService()

			If System.IO.File.Exists(confService.Path) Then
				config = confService.Cargar()
			End If

			If ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.Cheque Then
				config.HallarPuntosInteres.AgruparPequeños = True
			End If

			If _CalidadMaxima Then
				' Maximum quality forces 96 dpi for the prepared image and takes precedence over
				' the global quality.
				config.PrepararImagen.DpiImagenPreparada = 96
			ElseIf Not IsNothing(ModProcesarDocumentos.glObtenerVariosDocumentosCalidad) Then
				' Values below 24 keep the configured dpi; for example, 200 is used as is and 20
				' is ignored.
				If ModProcesarDocumentos.glObtenerVariosDocumentosCalidad >= 24 Then
					config.PrepararImagen.DpiImagenPreparada = ModProcesarDocumentos.glObtenerVariosDocumentosCalidad
				End If
			End If

			_ConfRecortar = config
		End If
		Return _ConfRecortar
	End Function

	''' <summary>
	''' The cropper is created once from the cached configuration, so the configuration must be
	''' settled before the first call.
	''' </summary>
	Public Function LibreriaRecorte() As IDividir
		If _LibreriaRecorte Is Nothing Then
			_LibreriaRecorte = ImageUtilitiesFactory.NewDividirImagen(ConfiguracionLibreriaRecorte())
		End If
		Return _LibreriaRecorte
	End Function

	''' <summary>
	''' Returns Correcto when either corner detection or a fallback crop succeeds; exceptions become
	''' General with their message.
	''' </summary>
	Public Function RecortarCropBorderColor() As Resultado
		Dim bHaHabidoProblema As Boolean = False
		Dim ResultadoRecortar As New Resultado With {.Codigo = EResultado.Correcto}
		Try

			If Esfondoblanco() = True Then

				'Fondo blanco
				If ModProcesarDocumentos.glObtenerVariosDocumentosCalidad < 48 Then
					' Below 48 the corner detection is skipped and the pixel-based fallback runs
					' directly.
					bHaHabidoProblema = True
				End If

				'Intentamos recortar por puntos
				If Not bHaHabidoProblema Then
					' Passing True measures inside a rectangle covering the whole image. A
					' Correcto result that leaves ArrayImagenes Nothing still counts as failure.
					ResultadoRecortar = RecortarMultiDocumento_HallandoEsquinas(True)
					If ResultadoRecortar.Codigo <> EResultado.Correcto OrElse ArrayImagenes Is Nothing Then
						bHaHabidoProblema = True
					End If
				End If

				'Si no se hay detectado por puntos de interes lo ponemos para que lo haga por pixeles
				If bHaHabidoProblema Then
					ObtenerNombreEscnaer()
					' Marked as an error first so that only a successful fallback restores
					' Correcto; any Texto from the corner attempt is kept.
					ResultadoRecortar.Codigo = EResultado.ErrorImagen

					' Names are compared in upper case: one containing the first substring but not
					' the longer second one goes to the scanner-specific cropper, and all others
					' go to white-border cropping.
					If Not String.IsNullOrEmpty(_sNombreEscaner) AndAlso
					   _sNombreEscaner.ToUpper().IndexOf("BROTHER ADS") >= 0 AndAlso
					   _sNombreEscaner.ToUpper().IndexOf("BROTHER ADS-1") < 0 Then
						obmezaRecortarBrotherADS._ImageId = _ImageId
						obmezaRecortarBrotherADS.CaraB = CaraB
						If obmezaRecortarBrotherADS.RercortarCrop_BrotherADS() = True Then
							ResultadoRecortar.Codigo = EResultado.Correcto
						End If
					Else
						If RecortarCropBorderBlanco() = True Then
							ResultadoRecortar.Codigo = EResultado.Correcto
						End If
					End If
				End If

			Else
				' Black-border path, with card and cheque sizes as the target and deskew enabled.
				ResultadoRecortar = RecortarCropBorderNegro(True, True)
			End If

		Catch ex As Exception
			ResultadoRecortar.Codigo = EResultado.General
			ResultadoRecortar.Texto = ex.Message
		End Try

		Return ResultadoRecortar
	End Function

	''' <summary>
	''' When nothing is extracted, ArrayImagenes keeps its previous value. With exactly one image
	''' _ImageId switches to it; with several it stays on the source.
	''' </summary>
	Public Function RecortarMultiDocumento(Optional separacionMinimaPuntos As Integer = 10) As Resultado
		Dim r As New Resultado With {.Codigo = EResultado.Correcto}
		Try
			Dim Lista = LibreriaRecorte().ExtraerImagenes(ModComponenteGdPicture.oGdPictureImaging, _ImageId)
			If Lista.Count > 0 Then
				ArrayImagenes = Lista.ToArray

				If ArrayImagenes.Length = 1 Then _ImageId = ArrayImagenes(0)
			End If
		Catch ex As Exception
			r.Codigo = EResultado.General
			r.Texto = ex.Message
		End Try

		Return r
	End Function

	Public Function RecortarMultiDocumentoConEsquinas(listaItems As List(Of ILayoutItem)) As Resultado
		Dim r As New Resultado With {.Codigo = EResultado.Correcto}
		Try
			Dim Lista = LibreriaRecorte().ExtraerImagenes(ModComponenteGdPicture.oGdPictureImaging, _ImageId, listaItems)
			' Unlike RecortarMultiDocumento, ArrayImagenes is assigned even when the list is
			' empty.
			ArrayImagenes = Lista.ToArray

			If ArrayImagenes.Length = 1 Then _ImageId = ArrayImagenes(0)
		Catch ex As Exception
			r.Codigo = EResultado.General
			r.Texto = ex.Message
		End Try
		Return r
	End Function
	Friend Function RecortarMultiDocumento_ObtenerInfoImagen(ByRef listaItems As List(Of ILayoutItem)) As Resultado
		Dim r As New Resultado With {.Codigo = EResultado.Correcto}
		Try
			' Detection only: no images are extracted and _ImageId is untouched.
			listaItems = LibreriaRecorte().ObtenerInfoImagen(ModComponenteGdPicture.oGdPictureImaging, _ImageId)
		Catch ex As Exception
			r.Codigo = EResultado.General
			r.Texto = ex.Message
		End Try
		Return r
	End Function

	Public Function ObtenerRectangulosContenedores(ByRef ListaRectangulos As List(Of Rectangle)) As Resultado
		Dim resultado As New Resultado With {.Codigo = EResultado.Correcto}
		Dim listaItems As List(Of ILayoutItem) = Nothing
		Try
			resultado = RecortarMultiDocumento_ObtenerInfoImagen(listaItems)
			If resultado.Codigo <> EResultado.Correcto Then
				Return resultado
			End If

			' Used only to filter out zones without corners or with undersized edges. Its Boolean
			' is not checked, so rejected zones do not fail this call.
			ValidarZonasExtraidas(listaItems)

			ListaRectangulos = New List(Of Rectangle)
			For Each item In listaItems
				ListaRectangulos.Add(item.RectanguloContenedor)
			Next

			' An empty list after filtering is reported as an image error instead of success.
			If ListaRectangulos.Count = 0 Then
				Return New Resultado With {.Codigo = EResultado.ErrorImagen, .Texto = "NO se han podido encontrar las esquinas de las imágenes"}
			End If

		Catch ex As Exception
			resultado.Codigo = EResultado.General
			resultado.Texto = ex.Message
		End Try

		Return resultado
	End Function
	''' <summary>
	''' Extraction runs only when every measured zone passes validation and at least one remains. On
	''' success _ImageId becomes the first extracted image even when there are several, and all
	''' handles stay in ArrayImagenes.
	''' </summary>
	Public Function RecortarMultiDocumento_HallandoEsquinas(Optional recortarRectanguloConcreto As Boolean = False, Optional MaxCalidad As Boolean = False) As Resultado
		Dim r As New Resultado With {.Codigo = EResultado.Correcto}
		Try

			Dim listaItems As List(Of ILayoutItem) = Nothing

			' Takes effect only if the configuration has not been built yet, since
			' ConfiguracionLibreriaRecorte caches it.
			If MaxCalidad Then _CalidadMaxima = True

			If recortarRectanguloConcreto Then
				Dim width As Integer = ModComponenteGdPicture.oGdPictureImaging.GetWidth(_ImageId)
				Dim height As Integer = ModComponenteGdPicture.oGdPictureImaging.GetHeight(_ImageId)

				listaItems = LibreriaRecorte().ObtenerInfoImagen(ModComponenteGdPicture.oGdPictureImaging, _ImageId, New List(Of Rectangle) From {New Rectangle(0, 0, width, height)})
			Else
				listaItems = LibreriaRecorte().ObtenerInfoImagen(ModComponenteGdPicture.oGdPictureImaging, _ImageId)
			End If

			Dim ValidacionCorrecta As Boolean = ValidarZonasExtraidas(listaItems)

			If listaItems.Count > 0 AndAlso ValidacionCorrecta Then
				Dim Lista = LibreriaRecorte().ExtraerImagenes(ModComponenteGdPicture.oGdPictureImaging, _ImageId, listaItems)
				ArrayImagenes = Lista.ToArray()
				If ArrayImagenes.Length >= 1 Then
					_ImageId = ArrayImagenes(0)
				End If
			Else
				r.Codigo = EResultado.ErrorImagen
			End If
		Catch ex As Exception
			r.Codigo = EResultado.General
			r.Texto = ex.Message
		End Try

		Return r
	End Function

	''' <summary>
	''' Returns True without inspecting the image, which sends RecortarCropBorderColor down the
	''' white-background path.
	''' </summary>
	Public Function Esfondoblanco() As Boolean
		Return True
	End Function

	''' <summary>
	''' The first argument is height and the second width, both in inches. The result flags a longer
	''' side of at most 3 or a shorter side of at most 2: 3.4 × 2.1 gives False, while 3.4 × 2.0
	''' gives True. Exceptions give False.
	''' </summary>
	Public Function MedidasInCorrectas(ByVal intInchAlto As Double, ByVal intIncAncho As Double) As Boolean
		Dim bRtn As Boolean
		Try


			bRtn = False
			If intIncAncho > intInchAlto Then
				If intIncAncho <= 3 Or intInchAlto <= 2 Then
					bRtn = True
				End If
			Else
				If intIncAncho <= 2 Or intInchAlto <= 3 Then
					bRtn = True
				End If
			End If
		Catch ex As Exception

		End Try
		Return bRtn
	End Function

	''' <summary>
	''' Tests each threshold on a clone, and only when the clone's size matches a known document
	''' does it crop the original, deskew against white and crop again. Thresholds run from 98 down
	''' to 90 in steps of 1, then 85 and 80; reaching 75 stops without trying it, so there are 11
	''' attempts. Returns False if none matched.
	''' </summary>
	Public Function RecortarCropBorderBlanco() As Boolean
		Dim bRtn As Boolean = False
		Dim bResultPrimerRecorteMalo As Boolean = False
		Dim iCalidadRecorte As Integer = 98
		Dim iImageIDTemp As Integer = 0
		Try
			While bResultPrimerRecorteMalo = False
				'Clonamos la imagen original
				iImageIDTemp = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(_ImageId)
				ModComponenteGdPicture.oGdPictureImaging.CropWhiteBorders(iImageIDTemp, iCalidadRecorte)
				If TamannoCorrectoBlanco(iImageIDTemp) = True Then
					bResultPrimerRecorteMalo = True
					ModComponenteGdPicture.oGdPictureImaging.CropWhiteBorders(_ImageId, iCalidadRecorte)
					ModComponenteGdPicture.oGdPictureImaging.AutoDeskew(_ImageId, 45, Color.White, 0.25F, True)
					ModComponenteGdPicture.oGdPictureImaging.CropWhiteBorders(_ImageId, iCalidadRecorte)
					bRtn = True
				Else
					If iCalidadRecorte > 90 Then
						iCalidadRecorte -= 1
					Else
						iCalidadRecorte -= 5
					End If
					If iCalidadRecorte <= 75 Then
						bResultPrimerRecorteMalo = True
					End If
				End If
				' The clone is released on every pass, matched or not.
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(iImageIDTemp)
			End While

		Catch ex As Exception

		End Try
		Return bRtn
	End Function

	Public Function RecortarCropBorderNegro(Optional ByVal bExcluirA4 As Boolean = False, Optional bConDesKew As Boolean = True) As Resultado
		Dim bDEsKew As Boolean = False
		Dim rRtn As Resultado = New Resultado With {.Codigo = EResultado.Correcto}
		Dim bResultPrimerRecorteMalo As Boolean = False
		Dim iCalidadRecorte As Integer = 45
		Dim iImageIDTemp As Integer = 0
		Try

			'primero comprobamos que no sea el doble cara de la tarjeta rota
			If TamannoCorrecto(_ImageId, bExcluirA4) Then
				If bConDesKew = True Then
					ModComponenteGdPicture.oGdPictureImaging.AutoDeskew(_ImageId, 45, Color.Black, 0.25F, True)
				End If

				Return rRtn

			Else
				If bConDesKew = True Then
					ModComponenteGdPicture.oGdPictureImaging.AutoDeskew(_ImageId, 45, Color.Black, 0.25F, True)
				End If
			End If

			' Thresholds rise from 45 to 49 by 1, then from 50 to 85 by 5; reaching 90 stops
			' without trying it, so there are 13 attempts. The clone is always judged against card
			' and cheque sizes.
			While bResultPrimerRecorteMalo = False
				'Clonamos la imagen original
				iImageIDTemp = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(_ImageId)
				ModComponenteGdPicture.oGdPictureImaging.CropBlackBorders(iImageIDTemp, iCalidadRecorte)
				If TamannoCorrecto(iImageIDTemp, True) = True Then
					bResultPrimerRecorteMalo = True
					ModComponenteGdPicture.oGdPictureImaging.CropBlackBorders(_ImageId, iCalidadRecorte)
					bDEsKew = True
				Else
					If iCalidadRecorte >= 50 Then
						iCalidadRecorte += 5
					ElseIf iCalidadRecorte >= 60 Then
						iCalidadRecorte += 10
					Else
						iCalidadRecorte += 1
					End If
					If iCalidadRecorte >= 90 Then
						bResultPrimerRecorteMalo = True
					End If
				End If
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(iImageIDTemp)
			End While

			' Deskews again only when no threshold was accepted and deskew was requested.
			If bDEsKew = False And bConDesKew = True Then
				ModComponenteGdPicture.oGdPictureImaging.AutoDeskew(_ImageId, 45, Color.Black, 0.25F, True)
			End If

		Catch ex As Exception
			rRtn.Codigo = EResultado.General
			rRtn.Texto = ex.Message
		End Try

		Return rRtn
	End Function

	Public Function TamannoCorrecto(ByVal ImageIDTemp As Integer, ByVal ExlcuirTamannoGRande As Boolean) As Boolean
		Dim bRtn As Boolean = False
		Try
			dAnchoCentimetros = ModComponenteGdPicture.oGdPictureImaging.GetWidthInches(ImageIDTemp) * 2.54
			dAltoCentimetros = ModComponenteGdPicture.oGdPictureImaging.GetHeightInches(ImageIDTemp) * 2.54
			' Swapping puts the longer side in dAnchoCentimetros, so orientation does not matter.
			' For example, 2.13 × 3.35 in becomes 8.51 × 5.41 cm, which EsTamannoDNITarjeta
			' accepts. Exceptions give False.
			If dAnchoCentimetros < dAltoCentimetros Then
				Dim dAnchoTmp As Double = dAltoCentimetros
				dAltoCentimetros = dAnchoCentimetros
				dAnchoCentimetros = dAnchoTmp
			End If
			If ExlcuirTamannoGRande = False Then
				If EsTamannoGRande() = True Then
					Return True
				Else
					Return False
				End If
			Else
				If EsTamannoChequeCorrecto() = True Then
					Return True
				End If
				If EsTamannoDNITarjeta() = True Then
					Return True
				End If
				If EsTamannoDNIPlastificadoCorrecto() = True Then
					Return True
				End If
				If EsTamannoDNIAntiguoSinBordes() = True Then
					Return True
				End If
			End If

		Catch ex As Exception

		End Try
		Return bRtn
	End Function

	''' <summary>
	''' Same as TamannoCorrecto with the card checks, except that the last check uses the wider
	''' EsTamannoDNIAntiguo range (10.8–11.3 × 6.2–7.3 cm) instead of the borderless one.
	''' </summary>
	Public Function TamannoCorrectoBlanco(ByVal ImageIDTemp As Integer) As Boolean
		Dim bRtn As Boolean = False
		Try
			dAnchoCentimetros = ModComponenteGdPicture.oGdPictureImaging.GetWidthInches(ImageIDTemp) * 2.54
			dAltoCentimetros = ModComponenteGdPicture.oGdPictureImaging.GetHeightInches(ImageIDTemp) * 2.54
			If dAnchoCentimetros < dAltoCentimetros Then
				Dim dAnchoTmp As Double = dAltoCentimetros
				dAltoCentimetros = dAnchoCentimetros
				dAnchoCentimetros = dAnchoTmp
			End If

			If EsTamannoChequeCorrecto() = True Then
				Return True
			End If
			If EsTamannoDNITarjeta() = True Then
				Return True
			End If
			If EsTamannoDNIPlastificadoCorrecto() = True Then
				Return True
			End If
			If EsTamannoDNIAntiguo() = True Then
				Return True
			End If

		Catch ex As Exception

		End Try
		Return bRtn
	End Function

	''' <summary>
	''' Each size check uses exclusive bounds on the longer side, then the shorter one; for example,
	''' 17.2 × 7.8 cm passes but a width of exactly 17.0 does not.
	''' </summary>
	Private Function EsTamannoChequeCorrecto() As Boolean
		Dim bRtn As Boolean = False
		Try
			If dAnchoCentimetros < 17.5 AndAlso dAnchoCentimetros > 17 Then
				If dAltoCentimetros > 7.6 AndAlso dAltoCentimetros < 8 Then
					Return True
				End If
			End If
		Catch ex As Exception
		End Try
		Return bRtn
	End Function
	Private Function EsTamannoDNIPlastificadoCorrecto() As Boolean
		Dim bRtn As Boolean = False
		Try
			If dAnchoCentimetros > 7.5 AndAlso dAnchoCentimetros < 8.2 Then
				If dAltoCentimetros > 4.6 AndAlso dAltoCentimetros < 5 Then
					Return True
				End If
			End If
		Catch ex As Exception
		End Try
		Return bRtn
	End Function

	Private Function EsTamannoDNITarjeta() As Boolean
		Dim bRtn As Boolean = False
		Try
			If dAnchoCentimetros > 8.3 AndAlso dAnchoCentimetros < 9.3 Then
				If dAltoCentimetros > 5.2 AndAlso dAltoCentimetros < 9.2 Then
					Return True
				End If
			End If
		Catch ex As Exception
		End Try
		Return bRtn
	End Function

	Private Function EsTamannoDNIAntiguo() As Boolean
		Dim bRtn As Boolean = False
		Try
			If dAnchoCentimetros > 10.8 AndAlso dAnchoCentimetros < 11.3 Then
				If dAltoCentimetros > 6.2 AndAlso dAltoCentimetros < 7.3 Then
					Return True
				End If
			End If
		Catch ex As Exception
		End Try
		Return bRtn
	End Function

	Private Function EsTamannoDNIAntiguoSinBordes() As Boolean
		Dim bRtn As Boolean = False
		Try
			If dAnchoCentimetros > 10.2 AndAlso dAnchoCentimetros < 10.5 Then
				If dAltoCentimetros > 6.2 AndAlso dAltoCentimetros < 6.5 Then
					Return True
				End If
			End If
		Catch ex As Exception
		End Try
		Return bRtn
	End Function

	''' <summary>
	''' Has only lower bounds, so anything beyond 22 × 18 cm qualifies.
	''' </summary>
	Private Function EsTamannoGRande() As Boolean
		Dim bRtn As Boolean = False
		Try
			If dAnchoCentimetros > 22 AndAlso dAltoCentimetros > 18 Then
				Return True
			End If
		Catch ex As Exception

		End Try
		Return bRtn
	End Function

	''' <summary>
	''' When the top-left corner holds content, the image is cut to a rectangle from the origin
	''' whose width comes from right-edge detection; otherwise it falls back to white-border
	''' cropping.
	''' </summary>
	Public Function RecortarBorderEsquinas() As Boolean
		Dim bRtn As Boolean = False
		Try
			Dim Posicion As Integer = DetectarPosicionEsquina()
			If Posicion = 0 Then
				intWidth = DetectarBordeDerecho()
				' Known widths get fixed heights. Any other width has its height found by
				' scanning, which reads intWidth, so the width must be set first.
				If intWidth = 1265 Then 'dnis
					intHeight = 750
				ElseIf intWidth = 2014 OrElse intWidth = 2064 Then 'licencia conducir
					intHeight = 945
				Else
					intHeight = DetectarBordeInferior()
				End If
				intLeft = 0
				intTop = 0
				ModComponenteGdPicture.oGdPictureImaging.AutoDeskew(_ImageId)
				ModComponenteGdPicture.oGdPictureImaging.Crop(_ImageId, intLeft, intTop, intWidth, intHeight)
				bRtn = True
			Else
				bRtn = RecortarCropBorderBlanco()
			End If

		Catch ex As Exception

		End Try

		Return bRtn
	End Function

	''' <summary>
	''' Clones the top-left 300 × 300 px square and returns 0 when it is not blank at threshold 95,
	''' or 4 when it is. It leaves the shared rectangle at 0, 0, 300, 300.
	''' </summary>
	Public Function DetectarPosicionEsquina() As Integer
		intLeft = 0
		intTop = 0
		intWidth = 300
		intHeight = 300
		Dim iPosicion As Integer = 4
		Dim iImageIDTemp As Integer = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImageArea(_ImageId, intLeft, intTop, intWidth, intHeight)
		If ModComponenteGdPicture.oGdPictureImaging.IsBlank(iImageIDTemp, 95, False) = False Then
			iPosicion = 0
		Else
			iPosicion = 4
		End If
		ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(iImageIDTemp)
		Return iPosicion
	End Function

	''' <summary>
	''' Walks 50 × 250 px strips leftward from the right edge in 50 px steps until one is not blank
	''' at threshold 90 or the position falls below 600. A result of 0 means every strip was blank.
	''' </summary>
	Public Function DetectarBordeDerecho() As Integer
		Dim iPosicion As Integer = 0
		Dim bEsFondo As Boolean = True
		intLeft = ModComponenteGdPicture.oGdPictureImaging.GetWidth(_ImageId)
		intTop = 0
		intWidth = 50
		intHeight = 250
		Dim iImageIDTemp As Integer
		While bEsFondo = True And intLeft >= 600
			intLeft -= 50

			iImageIDTemp = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImageArea(_ImageId, intLeft, intTop, intWidth, intHeight)
			bEsFondo = ModComponenteGdPicture.oGdPictureImaging.IsBlank(iImageIDTemp, 90, False)
			ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(iImageIDTemp)
		End While

		If bEsFondo = True Then
			Return iPosicion
		ElseIf intLeft >= 1059 AndAlso intLeft <= 1109 Then
			iPosicion = 1000
			Return iPosicion
		ElseIf intLeft = 1309 OrElse intLeft = 1359 Then
			iPosicion = 1265
			Return iPosicion
		ElseIf intLeft >= 1959 AndAlso intLeft <= 2014 Then
			iPosicion = 2014
			Return iPosicion
		Else
			' Otherwise the search moves right in 5 px steps with 15 × 400 px strips at threshold
			' 95. It stops at the first blank strip or 50 px past the found position, and the
			' result is never below 935. For example, content at 950 with the first blank strip at
			' 970 returns 970, while content found at 700 returns 935.
			iPosicion = intLeft
			bEsFondo = False
			intHeight = 400
			intWidth = 15
			While bEsFondo = False And intLeft <= (iPosicion + 50)
				intLeft += 5
				iImageIDTemp = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImageArea(_ImageId, intLeft, intTop, intWidth, intHeight)
				bEsFondo = ModComponenteGdPicture.oGdPictureImaging.IsBlank(iImageIDTemp, 95, False)
				ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(iImageIDTemp)
			End While
			iPosicion = intLeft
			If iPosicion < 935 Then
				iPosicion = 935
			End If
			Return iPosicion

		End If
	End Function

	''' <summary>
	''' Scans 25 px high strips of width intWidth from x 0 downward, starting at 600 in 10 px steps,
	''' until one is blank at threshold 95 or the position passes 2500. A result of 0 means no blank
	''' strip was found; otherwise the top of the blank strip is returned.
	''' </summary>
	Public Function DetectarBordeInferior() As Integer
		Dim iPosicion As Integer = 0
		Dim bEsFondo As Boolean = False
		Dim intLeftTmp As Integer = 0
		Dim intTopTmp As Integer = 590
		Dim intWidthTmp As Integer = intWidth
		Dim intHEightTmp As Integer = 25
		While bEsFondo = False And intTopTmp <= 2500
			intTopTmp += 10
			Dim iImageIDTemp As Integer = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImageArea(_ImageId, intLeftTmp, intTopTmp, intWidthTmp, intHEightTmp)
			bEsFondo = ModComponenteGdPicture.oGdPictureImaging.IsBlank(iImageIDTemp, 95, False)
			ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(iImageIDTemp)
		End While

		If bEsFondo = False Then
			Return iPosicion
		Else
			If intTopTmp = 740 Then
				intTopTmp = 750 'si es tan poco que no aportara informacion garantizrle ocr
			End If
			iPosicion = intTopTmp
			Return iPosicion
		End If
	End Function

	''' <summary>
	''' Only zones whose corners were found (Ok True) are measured and kept; the others are not
	''' copied into the list that replaces ListaDevuelta. A measured zone passes when one side is at
	''' least 7.2 cm and the other at least 4.2 cm, in either orientation. For example, a 1000
	''' px top edge at 300 dpi gives 1000 / 300 * 2.54 = 8.47 cm. The result is False if any
	''' measured zone is rejected or if nothing is kept.
	''' </summary>
	Friend Function ValidarZonasExtraidas(ByRef ListaDevuelta As Object) As Boolean
		Dim Lista As New List(Of ILayoutItem)

		Dim Valido As Boolean = True
		For Each ItemZona In ListaDevuelta
			If ItemZona.Ok Then
				Dim resx As Single = ModComponenteGdPicture.oGdPictureImaging.GetVerticalResolution(_ImageId)
				Dim resy As Single = ModComponenteGdPicture.oGdPictureImaging.GetHorizontalResolution(_ImageId)

				Dim width As Object = (ItemZona.Bordes.BordeSuperior.Length / resy) * 2.54
				Dim height As Object = (ItemZona.Bordes.BordeIzquierdo.Length / resx) * 2.54

				Dim tamannoCorrecto As Boolean = False

				If (height >= 7.2F AndAlso width >= 4.2F) OrElse (height >= 4.2F AndAlso width >= 7.2F) Then
					tamannoCorrecto = True
				End If

				If tamannoCorrecto = True Then
					Lista.Add(ItemZona)
				Else
					Valido = False
				End If
			End If
		Next

		ListaDevuelta = Lista
		'NO se han podido encontrar las esquinas de las imágenes
		If ListaDevuelta.Count = 0 Then
			Valido = False
		End If

		Return Valido
	End Function


	''' <summary>
	''' Converts the top and left edge lengths to centimetres without checking Ok, and accepts the
	''' zone when either passport test in the type-detection module matches.
	''' </summary>
	Friend Function ESunaZonaMasoMenosPasaporte(item As ILayoutItem) As Boolean
		Dim esPasaporte As Boolean = False

		Dim resx As Single = ModComponenteGdPicture.oGdPictureImaging.GetVerticalResolution(_ImageId)
		Dim resy As Single = ModComponenteGdPicture.oGdPictureImaging.GetHorizontalResolution(_ImageId)

		Dim width As Double = (item.Bordes.BordeSuperior.Length / resy) * 2.54
		Dim height As Double = (item.Bordes.BordeIzquierdo.Length / resx) * 2.54

		If ModDetectarTipoDocumento.EsPasaporteHorizontalSinRecortar(height, width) OrElse ModDetectarTipoDocumento.EsPasaporteVerticalSinRecortar(height, width) Then
			esPasaporte = True
		End If

		Return esPasaporte
	End Function
	''' <summary>
	''' Stops at the first zone that fails; an empty list returns True.
	''' </summary>
	Friend Function SonTodasZonaMasoMenosPasaporte(ListaItems As List(Of ILayoutItem)) As Boolean
		Dim rtn As Boolean = True

		For Each item In ListaItems
			If Not ESunaZonaMasoMenosPasaporte(item) Then
				rtn = False
				Exit For
			End If
		Next

		Return rtn
	End Function

End Class
