Partial Module ModTomaDecisionesGeneral


	''' <summary>
	''' 	A partir de la localidad se decide el valor la provincia corregida
	''' </summary>
	''' <param name="sProvincia"></param>
	''' <param name="sLocalidad"></param>
	''' 
	Public Function DecidirProvincia(ByRef sProvincia As String, _
									 ByVal sLocalidad As String) As Integer

		Dim intCampoConfianza As Integer = 0

		If IsNothing(sLocalidad) = False Then
			' A newline at index 0 does not count as a second line; only text both before and
			' after a newline is treated as two locality lines.
			If sLocalidad.IndexOf(vbNewLine) > 0 Then
				' Splitting on vbCr leaves the line feed at the start of the second element, and
				' the Trim after Replace is what removes it.
				Dim vLocalidad() As String = sLocalidad.Split(vbCr)
				vLocalidad(1) = vLocalidad(1).Replace(vbNewLine, "").Trim

				' The second line is tried first. sProvincia is ByRef, so this call may already
				' rewrite it, and the call on the first line then starts from that rewritten
				' value.
				intCampoConfianza = CorregirUnaProvincia(sProvincia, vLocalidad(1))

				'Si hay confianza 100 en la segunda linea entonces se ha identificado el lugar y no es necesario comprobar la primera
				If intCampoConfianza = Constantes.cnstConfianza100 Then
					intCampoConfianza = Constantes.cnstConfianza100
				Else
					intCampoConfianza = CorregirUnaProvincia(sProvincia, vLocalidad(0))
				End If

			Else
				intCampoConfianza = CorregirUnaProvincia(sProvincia, sLocalidad)

			End If
		Else
			' A Nothing locality is still passed on; CorregirUnaProvincia looks it up only when
			' the province read gives no answer.
			intCampoConfianza = CorregirUnaProvincia(sProvincia, sLocalidad)
		End If

		Return intCampoConfianza

	End Function

	''' <summary>
	''' Se intenta corregir una provincia y se devuelve la confianza (0, 50, 75 o 100)
	''' Si se pasa una cadena sin valor, se obtiene a partir de la localidad con 100 o si no 0
	''' </summary>
	''' <param name="sProvincia"></param>
	''' <param name="sLocalidad"></param>
	''' <returns></returns>
	Public Function CorregirUnaProvincia(ByRef sProvincia As String, _
										 ByVal sLocalidad As String) As Integer

		Dim intConfianza As Integer = Constantes.cnstConfianza100
		Dim strProvinciaCorregida As String = ""
		Dim strProvinciaAux As String = ""

		' With no province read, the locality is the only source: 100 if it maps to a province,
		' otherwise 0 with sProvincia left unchanged.
		If String.IsNullOrEmpty(sProvincia) Then
			'debemos obtener la provincia a partir de la localidad
			strProvinciaCorregida = Diccionarios.CiudadesProvincias.ObtenerProvincia(sLocalidad)
			If String.IsNullOrEmpty(strProvinciaCorregida) = False Then
				sProvincia = strProvinciaCorregida
				Return Constantes.cnstConfianza100
			Else
				Return 0
			End If
		End If

		' Spaces are removed only for this test, so any read containing CORUÑA or CORUNA, such as
		' "LA CORUNA", becomes "A CORUÑA" and reaches the final Return with 100.
		strProvinciaAux = sProvincia.Replace(" ", "")
		If strProvinciaAux.IndexOf("CORUÑA") >= 0 OrElse strProvinciaAux.IndexOf("CORUNA") >= 0 Then
			sProvincia = "A CORUÑA"

		Else

			Dim strProvinciaInt As String = ""

			'Aqui detectamos si la cadena de entrada esta ya correcta
			'Si no, se corrige con el diccionario de provincias o se obtiene a partir de la localidad
			'Despues se comprueba sin espacios y por ultimo se busca la provincia mas cercana
			'Si no se obtiene un valor claro se devuelve 50

			If Diccionarios.Provincias.ExisteClave(sProvincia) = True Then
				'LLAMA_COSTAS, LLEIDA, BARCELONA
				intConfianza = Constantes.cnstConfianza100
			Else
				'primera busquda de provincias
				strProvinciaInt = Diccionarios.Provincias.ObtenerCorreccion(sProvincia)
				' Fallbacks once the dictionary correction fails: province from the locality
				' (100), the read without spaces (100), the closest key (75), otherwise 50 with
				' sProvincia unchanged. The locality lookup runs first, so it wins over a province
				' that would match once its spaces are removed.
				If String.IsNullOrEmpty(strProvinciaInt) = True Then
					' debemos obtener la provincia a partir de la localidad
					strProvinciaInt = Diccionarios.CiudadesProvincias.ObtenerProvincia(sLocalidad)
					If String.IsNullOrEmpty(strProvinciaInt) = False Then
						sProvincia = strProvinciaInt
						Return Constantes.cnstConfianza100
					End If

					'no ha encontrado provincia a partir de la localidad
					If sProvincia.IndexOf(" ") > 0 Then
						'Se compara sin espacios y, si se encuentra, se eliminan los espacios.
						strProvinciaInt = sProvincia.Replace(" ", "")
						If Diccionarios.Provincias.ExisteClave(strProvinciaInt) = True Then
							'Hay que quitar los espacios
							'LLAMA_COSTAS, LLEIDA, BARCELONA
							sProvincia = strProvinciaInt
							Return Constantes.cnstConfianza100
						End If
					End If

					'1
					strProvinciaInt = Diccionarios.Provincias.ObtenerClaveMasCercana(sProvincia)
					If String.IsNullOrEmpty(strProvinciaInt) = False Then
						sProvincia = strProvinciaInt
						Return Constantes.cnstConfianza75
					Else
						Return Constantes.cnstConfianza50
					End If
				Else
					' ha encontrado una provincia corregida desde la cadena de entrada
					sProvincia = strProvinciaInt
					Return Constantes.cnstConfianza100
				End If

			End If

		End If

		Return intConfianza

	End Function

	''' <summary>
	''' 	A partir de la localidad se decide el valor la provincia corregida
	''' </summary>
	''' <param name="sProvincia"></param>
	''' <param name="sLocalidad"></param>
	''' 
	Public Function DecidirProvinciaNacimiento(ByRef sProvincia As String, _
											   ByVal sLocalidad As String, _
											   ByVal intIndiceConfianzaLugar As Integer) As Integer

		'Conf cuando el lugar es un pais o provincia = 0 o 50, 75, 100%
		Dim sProvincia2 As String = ""
		Dim intConfianzaLugar As Integer = 0
		Dim strLocaNacPais As String = ""
		intConfianzaLugar = intIndiceConfianzaLugar

		' sLocalidad must not be Nothing, since Contains and IndexOf are called on it before any
		' null check. DONOSTIA gives GUIPUZCOA at 100 whatever the province read.
		If sLocalidad.Contains("DONOSTIA") = True Then
			sProvincia = "GUIPUZCOA"
			Return Constantes.cnstConfianza100
		End If

		If String.IsNullOrEmpty(sProvincia) Then
			If intIndiceConfianzaLugar = Constantes.cnstConfianza97 Then
				sProvincia2 = Diccionarios.CiudadesPaises.ObtenerPais(sLocalidad)
				If String.IsNullOrEmpty(sProvincia2) = False Then
					sProvincia = sProvincia2
					Return Constantes.cnstConfianza100
				End If
			Else
				Dim vLocalidadArray() As String

				If sLocalidad.IndexOf(vbNewLine) > 0 Then
					vLocalidadArray = sLocalidad.Split(vbCr)
					vLocalidadArray(1) = vLocalidadArray(1).Replace(vbNewLine, "").Trim

					' MURCIA as the whole second line is taken as the province directly, with no
					' dictionary lookup; otherwise the second line is looked up before the first.
					If vLocalidadArray(1) = "MURCIA" Then
						strLocaNacPais = "MURCIA"
					Else
						strLocaNacPais = Diccionarios.CiudadesProvincias.ObtenerProvincia(vLocalidadArray(1))
						If String.IsNullOrEmpty(strLocaNacPais) Then
							strLocaNacPais = Diccionarios.CiudadesProvincias.ObtenerProvincia(vLocalidadArray(0).Trim)
						End If
					End If
				Else
					strLocaNacPais = Diccionarios.CiudadesProvincias.ObtenerProvincia(sLocalidad)
				End If

				If String.IsNullOrEmpty(strLocaNacPais) = False Then
					'Se ha obtenido la provincia a partir de la localidad
					sProvincia = strLocaNacPais
					Return Constantes.cnstConfianza100
				Else
					' Neither line maps to a province: 0 with sProvincia still empty.
					Return 0
				End If
			End If
		End If

		Dim strProvinciaAux As String = sProvincia.Replace(" ", "")
		If strProvinciaAux.IndexOf("CORUÑA") >= 0 OrElse strProvinciaAux.IndexOf("CORUNA") >= 0 Then
			sProvincia = "A CORUÑA"
			Return Constantes.cnstConfianza100
		End If

		Dim strProvinciaInt As String = ""

		' cnstConfianza97 marks the place as a country, so this branch checks the country
		' dictionaries instead of provinces; anything unresolved ends at 50.
		If intIndiceConfianzaLugar = Constantes.cnstConfianza97 Then
			If Diccionarios.Paises.ExisteClave(sProvincia) Then
				Return Constantes.cnstConfianza100
			End If

			'se buscan los posibles paises
			strProvinciaInt = Diccionarios.Paises.ObtenerCorreccion(sProvincia)

			'Si viene informado se devuelve la corrección de pais
			'sino se utiliza la localidad para obtener el nombre del país
			'sino se prueba el pais sin espacios
			If String.IsNullOrEmpty(strProvinciaInt) Then
				strLocaNacPais = Diccionarios.CiudadesPaises.ObtenerPais(sLocalidad)
				If String.IsNullOrEmpty(strLocaNacPais) = False Then
					sProvincia = strLocaNacPais
					Return Constantes.cnstConfianza100
				Else
					If sProvincia.IndexOf(" ") > 0 Then
						strLocaNacPais = sProvincia.Replace(" ", "")
						If Diccionarios.Paises.ExisteClave(strLocaNacPais) Then
							sProvincia = strLocaNacPais
							Return Constantes.cnstConfianza100
						End If
					End If
				End If
			Else
				sProvincia = strProvinciaInt

				Return Constantes.cnstConfianza100
			End If

			Return Constantes.cnstConfianza50

		Else

			'se devuelve la cadena buena o con espacios si es el caso
			If Diccionarios.Provincias.ExisteClave(sProvincia) = True Then
				'LLAMA_COSTAS, LLEIDA, BARCELONA
				Return Constantes.cnstConfianza100
			End If

			' A country in the province field is accepted unchanged and reported as
			' cnstConfianza97, so the caller can tell it apart from a province at 100.
			If Diccionarios.Paises.ExisteClave(sProvincia) = True Then
				Return Constantes.cnstConfianza97
			End If

			'primera busquda de provincias y (paises)
			strProvinciaInt = Diccionarios.Provincias.ObtenerCorreccion(sProvincia)
			' Fallback order: locality to province, province without spaces, country correction
			' (cnstConfianza97), country without spaces, closest province (75), else 50. Because
			' the closest-province search runs last, a read that corrects to a country stays a
			' country.
			If String.IsNullOrEmpty(strProvinciaInt) = True Then
				' debemos obtener la provincia a partir de la localidad
				If sLocalidad.IndexOf(vbNewLine) > 0 Then
					Dim vLocalidad() As String = sLocalidad.Split(vbCr)
					vLocalidad(1) = vLocalidad(1).Replace(vbNewLine, "").Trim
					strLocaNacPais = Diccionarios.CiudadesProvincias.ObtenerProvincia(vLocalidad(1))
					If String.IsNullOrEmpty(strLocaNacPais) Then
						strLocaNacPais = Diccionarios.CiudadesProvincias.ObtenerProvincia(vLocalidad(0).Trim)
					End If
				Else
					strLocaNacPais = Diccionarios.CiudadesProvincias.ObtenerProvincia(sLocalidad)
				End If

				If String.IsNullOrEmpty(strLocaNacPais) = False Then
					sProvincia = strLocaNacPais
					Return Constantes.cnstConfianza100
				End If

				'no ha encontrado provincia a partir de la localidad

				If sProvincia.IndexOf(" ") > 0 Then
					strLocaNacPais = sProvincia.Replace(" ", "")
					If Diccionarios.Provincias.ExisteClave(strLocaNacPais) = True Then
						'LLAMA_COSTAS, LLEIDA, BARCELONA
						sProvincia = strLocaNacPais
						Return Constantes.cnstConfianza100
					End If
				End If

				'3
				' busca un nombre de pais
				' si nombre de pais devuelve 97
				strProvinciaInt = Diccionarios.Paises.ObtenerCorreccion(sProvincia)
				If String.IsNullOrEmpty(strProvinciaInt) = False Then
					' El pais se devuelve corregido
					' Se ha detectado que la provincia era un pais
					sProvincia = strProvinciaInt
					Return Constantes.cnstConfianza97
				End If

				'4
				'Por si no tenga espacios, y sea pais
				If sProvincia.IndexOf(" ") > 0 Then
					strLocaNacPais = sProvincia.Replace(" ", "")
					If Diccionarios.Paises.ExisteClave(strLocaNacPais) Then
						sProvincia = strLocaNacPais
						Return Constantes.cnstConfianza100
					End If
				End If

				'5
				strProvinciaInt = Diccionarios.Provincias.ObtenerClaveMasCercana(sProvincia)
				If String.IsNullOrEmpty(strProvinciaInt) = False Then
					sProvincia = strProvinciaInt

					Return Constantes.cnstConfianza75
				End If

				'6
				Return Constantes.cnstConfianza50

			Else
				' ha encontrado una provincia corregida desde la cadena de entrada
				sProvincia = strProvinciaInt
				Return Constantes.cnstConfianza100

			End If

		End If

	End Function

	''' <summary>
	''' TOMA DECISIONES Localidad
	''' </summary>
	''' <param name="sLocalidad"></param>
	''' <returns></returns>
	Public Function DecidirLocalidad(ByRef sLocalidad As String) As Integer

		' Empty or Nothing gives 0 and leaves sLocalidad as it is.
		If String.IsNullOrEmpty(sLocalidad) Then
			Return 0

		ElseIf sLocalidad.Contains("DONOSTIA") OrElse _
			   sLocalidad.Contains("SAN SEBASTIAN") Then
			' Any read containing either name, on one line or two, is replaced by the combined
			' name.
			sLocalidad = "DONOSTIA-SAN SEBASTIAN"
			Return Constantes.cnstConfianza100

		Else
			If sLocalidad.IndexOf(vbNewLine) > 0 Then
				Dim intConflinea1 As Integer = Constantes.cnstConfianza50
				Dim intConflinea2 As Integer = Constantes.cnstConfianza50
				Dim vLocalidadArray() As String
				' Only elements 0 and 1 are used; element 1 starts with the line feed, which the
				' Trim below removes.
				vLocalidadArray = sLocalidad.Split(vbCr)

				' CorregirUnaLocalidad takes its argument ByRef, so the array element receives the
				' corrected first line before it is copied into sLocalidad.
				intConflinea1 = CorregirUnaLocalidad(vLocalidadArray(0))
				sLocalidad = vLocalidadArray(0)

				vLocalidadArray(1) = vLocalidadArray(1).Replace(vbNewLine, "").Trim

				intConflinea2 = CorregirUnaLocalidad(vLocalidadArray(1))
				' The lines are rejoined with vbNewLine whatever separator the input had.
				sLocalidad = sLocalidad + vbNewLine + vLocalidadArray(1)
				' Combined score: two lines at 50 or less give the higher of the two, 100 and 100
				' gives 100, any other pair, such as 100 and 50, gives 75.
				If intConflinea1 <= Constantes.cnstConfianza50 And intConflinea2 <= Constantes.cnstConfianza50 Then
					Return Math.Max(intConflinea1, intConflinea2)
				ElseIf intConflinea1 = Constantes.cnstConfianza100 And intConflinea2 = Constantes.cnstConfianza100 Then
					Return Constantes.cnstConfianza100
				Else
					Return Constantes.cnstConfianza75
				End If

			Else
				Return CorregirUnaLocalidad(sLocalidad)

			End If

		End If

	End Function

	''' <summary>
	''' 	Corrige una localidad; si solo se reconoce como cadena de letras devuelve 50
	''' </summary>
	''' <param name="sLocalidad"></param>
	''' <returns></returns>
	''' <remarks>Se incluyen las ciudades subjetivas, ver diccionario de ciudades</remarks>
	Public Function CorregirUnaLocalidad(ByRef sLocalidad As String) As Integer

		Dim sAux As String

		' sLocalidad must not be Nothing.
		sAux = sLocalidad.Replace(" ", "")

		If sAux.IndexOf("CORUÑA") >= 0 OrElse sAux.IndexOf("CORUNA") >= 0 Then
			sLocalidad = "A CORUÑA"
			Return Constantes.cnstConfianza100

		ElseIf sLocalidad = "MADRJD" OrElse sLocalidad = "MAORIO" OrElse sLocalidad = "MADRTB" OrElse sLocalidad = "MADRTD" OrElse sLocalidad = "MAD IDH" Then
			sLocalidad = "MADRID"
			Return Constantes.cnstConfianza100

		End If

		'Devuelve 100 cuando la localidad es exacta. Si intento corregir devolvera localidad corregida
		If Diccionarios.Localidades.ExisteClave(sLocalidad) Then
			Return Constantes.cnstConfianza100
		End If

		Dim sAux2 As String = ""

		' Fallback order: dictionary correction, the read without spaces (exact, then corrected),
		' the province dictionary, then a letters-only test. Every match returns 100; an unmatched
		' string of valid name letters returns 50, anything else 0.
		sAux2 = Diccionarios.Localidades.ObtenerCorreccion(sLocalidad)

		If String.IsNullOrEmpty(sAux2) Then
			' Only a space after the first character counts; a read with no inner space goes
			' straight to the province check.
			If sLocalidad.IndexOf(" ") > 0 Then

				sAux2 = sLocalidad.Replace(" ", "")

				If Diccionarios.Localidades.ExisteClave(sAux2) Then
					sLocalidad = sAux2
					Return Constantes.cnstConfianza100
				End If

				'Si es una localidad compuesta se eliminan los espacios y se intenta corregir de nuevo
				'devuelvo el valor corregido.
				sAux2 = sLocalidad.Replace(" ", "")
				sAux2 = Diccionarios.Localidades.ObtenerCorreccion(sAux2)

				If String.IsNullOrEmpty(sAux2) Then
					' Jumps into the Else branch so that a compound read that failed both locality
					' lookups still gets the province and letters-only checks.
					GoTo corregirLocalidadCiudad
				Else
					sLocalidad = sAux2
					Return Constantes.cnstConfianza100

				End If


			Else
				' No sabemos si un dato, viene de un localidad que esta en un campo que no es su posicion. DEVEMOS CORREGIR CON UN POSIBLE FALLO PORVINCIA
corregirLocalidadCiudad:

				sAux2 = Diccionarios.Provincias.ObtenerCorreccion(sLocalidad)
				If String.IsNullOrEmpty(sAux2) = False Then
					sLocalidad = sAux2
					Return Constantes.cnstConfianza100
				Else

					If ModFuncionesCadenas.EsCadenaSoloLetrasNombresValidos(sLocalidad) Then
						Return Constantes.cnstConfianza50

					Else
						Return 0
					End If

				End If

			End If

		Else
			sLocalidad = sAux2
			Return Constantes.cnstConfianza100

		End If

	End Function

	''' <summary>
	''' TOMA DE DECISIONES LOCALIDAD DE NACIMIENTO
	''' </summary>
	''' <param name="sLocalidad"></param>
	''' <returns></returns>
	''' <remarks>
	''' Tomar decisión sobre las localidades de nacimiento. Tiene en cuenta que si se introdujo
	'''  más de un valor para la localidad se tendrá en cuenta en esta decisión.
	'''  Si no se corrige se busca entre las grandes ciudades, que devuelven 97. </remarks>
	Public Function DecidirLocalidadNacimiento(ByRef sLocalidad As String) As Integer

		Dim IntCorrecionLocalidadNac As Integer = Constantes.cnstConfianza50
		Dim strProvCorreccion As String = ""

		If String.IsNullOrEmpty(sLocalidad) Then
			Return 0

		ElseIf sLocalidad.Contains("DONOSTIA") OrElse _
			   sLocalidad.Contains("SAN SEBASTIAN") Then
			sLocalidad = "DONOSTIA-SAN SEBASTIAN"
			Return Constantes.cnstConfianza100
		End If

		' Only multi-word reads without a hyphen are split into pieces; a hyphenated read is
		' corrected as a whole.
		If sLocalidad.IndexOf(" ") > 0 AndAlso sLocalidad.IndexOf("-") < 0 Then
			Dim vLocalidadesCiudades As String()

			Dim vLocalidadCorreccion As Integer = 0
			' A read without a carriage return is split on spaces; any other read is split
			' on vbCr.
			If sLocalidad.IndexOf(vbCr) < 0 Then
				vLocalidadesCiudades = sLocalidad.Split(New Char() {" "c})
			Else
				vLocalidadesCiudades = sLocalidad.Split(vbCr)
			End If

			Dim strNacimientoLocalidadUP As String = CStr(vLocalidadesCiudades.GetUpperBound(0))
			' The last piece is treated as a possible province; with a single piece it is the
			' whole trimmed read.
			strProvCorreccion = vLocalidadesCiudades(CInt(strNacimientoLocalidadUP)).Trim

			' Matching "URCIA" also catches a misread first letter.
			If strProvCorreccion = "MURCIA" OrElse strProvCorreccion.Contains("URCIA") Then
				IntCorrecionLocalidadNac = Constantes.cnstConfianza100
				strProvCorreccion = ""
				' The earlier pieces are joined with a leading space, trimmed below, and stored
				' before MURCIA with vbCr. The score is 100 only if those pieces correct at 100,
				' otherwise 75.
				For intNL As Integer = 0 To CInt(strNacimientoLocalidadUP) - 1
					strProvCorreccion = strProvCorreccion & " " & vLocalidadesCiudades(intNL)
				Next
				vLocalidadCorreccion = CorregirUnaLocalidad(strProvCorreccion)
				sLocalidad = strProvCorreccion.Trim & vbCr & "MURCIA"
				If vLocalidadCorreccion = Constantes.cnstConfianza100 Then
					IntCorrecionLocalidadNac = Constantes.cnstConfianza100
				Else
					IntCorrecionLocalidadNac = Constantes.cnstConfianza75
				End If

			Else
				' Both calls rewrite their argument ByRef: the first sLocalidad, the second
				' strProvCorreccion.
				IntCorrecionLocalidadNac = CorregirUnaLocalidad(sLocalidad)
				If IntCorrecionLocalidadNac <= Constantes.cnstConfianza50 Then
					IntCorrecionLocalidadNac = CorregirUnaLocalidad(strProvCorreccion)
					If IntCorrecionLocalidadNac <= Constantes.cnstConfianza50 Then
						' 45 marks a read that neither the whole text nor the last piece could
						' correct; it survives to the end unless a large city matches.
						IntCorrecionLocalidadNac = Constantes.cnstConfianza45

					Else
						strProvCorreccion = ""
						For intNL As Integer = 0 To CInt(strNacimientoLocalidadUP) - 1
							' Here pieces are joined without separators, e.g. "SAN" and "JAVIER"
							' give "SANJAVIER"; sLocalidad is rebuilt only if that joined form
							' corrects at 100.
							strProvCorreccion = strProvCorreccion & vLocalidadesCiudades(intNL)
						Next
						vLocalidadCorreccion = CorregirUnaLocalidad(strProvCorreccion)

						If vLocalidadCorreccion = Constantes.cnstConfianza100 Then
							sLocalidad = strProvCorreccion.Trim & vbCr & vLocalidadesCiudades(CInt(strNacimientoLocalidadUP)).Trim
						End If

						If IntCorrecionLocalidadNac = Constantes.cnstConfianza50 And vLocalidadCorreccion = Constantes.cnstConfianza50 Then
							IntCorrecionLocalidadNac = Constantes.cnstConfianza50

						ElseIf IntCorrecionLocalidadNac = Constantes.cnstConfianza100 And vLocalidadCorreccion = Constantes.cnstConfianza100 Then
							IntCorrecionLocalidadNac = Constantes.cnstConfianza100

						Else
							IntCorrecionLocalidadNac = Constantes.cnstConfianza75
						End If

					End If
				End If

			End If

		Else
			IntCorrecionLocalidadNac = CorregirUnaLocalidad(sLocalidad)

		End If

		' Scores of 50 or less go on to the large-city dictionary, which reports cnstConfianza97
		' rather than 100.
		If IntCorrecionLocalidadNac > Constantes.cnstConfianza50 Then
			Return IntCorrecionLocalidadNac
		Else
			strProvCorreccion = ""
			If Diccionarios.GrandesCiudades.ExisteClave(sLocalidad) Then
				Return Constantes.cnstConfianza97
			Else
				strProvCorreccion = Diccionarios.GrandesCiudades.ObtenerCorreccion(sLocalidad)
				If String.IsNullOrEmpty(strProvCorreccion) = False Then
					sLocalidad = strProvCorreccion
					Return Constantes.cnstConfianza97

				Else
					strProvCorreccion = ModFuncionesCadenas.Cambiar_H_por_M(sLocalidad)
					If Diccionarios.GrandesCiudades.ExisteClave(strProvCorreccion) Then
						sLocalidad = strProvCorreccion
						Return Constantes.cnstConfianza97

					ElseIf IntCorrecionLocalidadNac = Constantes.cnstConfianza45 Then
						Return Constantes.cnstConfianza45

					ElseIf IntCorrecionLocalidadNac = 0 AndAlso ModFuncionesCadenas.EsCadenaSoloLetras(sLocalidad) = False Then
						Return 0

					Else
						Return Constantes.cnstConfianza50

					End If

				End If
			End If

		End If

	End Function


End Module
