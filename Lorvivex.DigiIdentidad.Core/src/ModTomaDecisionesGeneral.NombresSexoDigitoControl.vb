Partial Module ModTomaDecisionesGeneral


	''' <summary>
	''' Toma una decision para devolver solo un valor de nombre
	'''  a partir de los valores leidos
	''' Las cadenas obtienen unas confianzas determinadas que siempre van de 0 a 100
	''' </summary>
	''' <param name="Di"></param>
	''' <remarks></remarks>
	Public Sub DecidirNombrePropio(ByRef Di As obmezaDocumentoIdentidad)

		' The three class methods used below read from and write into this same Di.
		Dim oNombresPropio As New NombresPropios_TomaDecisiones(Di)

		' Both readings empty: the given name is cleared and scored 0. Bis is the front-face
		' reading, NombrePropioCaraOCRB the machine-zone one.
		If String.IsNullOrEmpty(Di.NombrePropioBis) And String.IsNullOrEmpty(Di.NombrePropioCaraOCRB) Then
			Di.NombrePropio = ""
			Di.NombrePropioBis = Di.NombrePropio
			Di.NombrePropioConfianza = 0

		Else
			If String.IsNullOrEmpty(Di.NombrePropioBis) Then
				'Tratar el nombre propio de la cara OCRB
				oNombresPropio.AsignarConfianza_NombrePropioOCRB()

			Else
				If String.IsNullOrEmpty(Di.NombrePropioCaraOCRB) Then
					'Tratar el campo de la cara anverso si tenemos datos
					oNombresPropio.AsignarConfianza_NombrePropioBis()

				Else
					oNombresPropio.DecidirEntreDosNombresPropios()

				End If

			End If
		End If

	End Sub


	''' <summary>
	''' Toma una decision del valor primer apellido
	''' </summary>
	''' <param name="Di"></param>
	''' <remarks></remarks>
	Public Sub DecidirApellidoPrimero(ByRef Di As obmezaDocumentoIdentidad)

		' Di.NombrePropio must not be Nothing when both readings are present and differ, since
		' Replace is called on it. DecidirApellidoSegundo reads the values and the 22 flag left
		' here, so it must run after this method.
		Dim sAux As String = ""
		Dim sAux2 As String = ""
		Dim IntponS As Integer
		Dim sNombreApellidoPrimeroOCRB_M As String = ""
		Dim sNombreApellidoPrimeroBis_M As String = ""
		Dim sNombreApellidoPrimeroCorregido As String = ""
		Dim sNombreApellidoSegundoCorregido As String = ""


		'tratamos el campo apellido en el caso de disponer de Bis y OCRB
		If String.IsNullOrEmpty(Di.NombreApellidoPrimeroBis) And String.IsNullOrEmpty(Di.NombreApellidoPrimeroOCRB) Then
			Di.NombreApellidoPrimero = ""
			Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
			Di.NombreApellidoPrimeroConfianza = 0

		ElseIf String.IsNullOrEmpty(Di.NombreApellidoPrimeroBis) Then

			' OCRB reading only: base score 25 after ArreglarPosibleLetras. Each later match lifts
			' it to 100; with no match it stays 25 with the repaired OCRB value.
			Di.NombreApellidoPrimero = ArreglarPosibleLetras(Di.NombreApellidoPrimeroOCRB)
			Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero

			Di.NombreApellidoPrimeroConfianza = 25

			' El diccionario de apellidos SOLO CONTIENE NOMBRES CORRECTOS
			'Esta linea constituye una gran fuente de correccion
			If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoPrimero) Then
				Di.NombreApellidoPrimeroConfianza = 100
			Else
				'SE INTENTA CORREGIR EL NOMBRE desde el dato leido
				sNombreApellidoPrimeroCorregido = Diccionarios.Apellidos.ObtenerCorreccion(Di.NombreApellidoPrimero)
				If String.IsNullOrEmpty(sNombreApellidoPrimeroCorregido) Then

					'Apellido con H por M
					sNombreApellidoPrimeroOCRB_M = Cambiar_H_por_M(Di.NombreApellidoPrimeroOCRB)
					If Diccionarios.Apellidos.ExisteClave(sNombreApellidoPrimeroOCRB_M) Then
						Di.NombreApellidoPrimero = sNombreApellidoPrimeroOCRB_M
						Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
						Di.NombreApellidoPrimeroConfianza = 100
					Else
						' Machine-zone text has no Ñ, so N is tried as Ñ. Replace changes every N
						' at once, e.g. "NUNEZ" becomes "ÑUÑEZ".
						IntponS = Di.NombreApellidoPrimeroOCRB.IndexOf("N")

						If IntponS >= 0 Then
							sAux2 = Di.NombreApellidoPrimeroOCRB.Replace("N", "Ñ")
							If Diccionarios.Apellidos.ExisteClave(sAux2) Then
								Di.NombreApellidoPrimero = sAux2
								Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
								Di.NombreApellidoPrimeroConfianza = 100
							Else
								' The last correction attempt reuses the H-to-M form, not the
								' N-to-Ñ one.
								sNombreApellidoPrimeroCorregido = Diccionarios.Apellidos.ObtenerCorreccion(sNombreApellidoPrimeroOCRB_M)
								If String.IsNullOrEmpty(sNombreApellidoPrimeroCorregido) = False Then
									Di.NombreApellidoPrimero = sNombreApellidoPrimeroCorregido
									Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
									Di.NombreApellidoPrimeroConfianza = 100
								End If
							End If
						Else
							sNombreApellidoPrimeroCorregido = Diccionarios.Apellidos.ObtenerCorreccion(sNombreApellidoPrimeroOCRB_M)
							If String.IsNullOrEmpty(sNombreApellidoPrimeroCorregido) = False Then
								Di.NombreApellidoPrimero = sNombreApellidoPrimeroCorregido
								Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
								Di.NombreApellidoPrimeroConfianza = 100
							End If
						End If

					End If


				Else
					Di.NombreApellidoPrimero = sNombreApellidoPrimeroCorregido
					Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
					Di.NombreApellidoPrimeroConfianza = 100
				End If
			End If

		ElseIf String.IsNullOrEmpty(Di.NombreApellidoPrimeroOCRB) Then

			' ARREGLA SILABAS PRIMERO
			' UTILIZA ARTICULOS SEGUN CADENA EN LA ARTICULOS
			'
			' de vera = de vera
			'  la calle = la calle
			'
			' einriquez = enriquez
			' 
			' arioja = a rioja
			' delaparte = de la parte
			' mdelgado = m delgado
			' Busco y arreglo los pares de silabas 

			Di.NombreApellidoPrimero = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarSilabas(Di.NombreApellidoPrimeroBis)))
			Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
			'MANTENGO UNA CONFIANZA BAJA PARA QUE CUANDO HAYA LETRAS NO FORMADAS SE PUEDA COMPARAR EN EL DICCIONARIO
			Di.NombreApellidoPrimeroConfianza = 25

			If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoPrimero) Then
				Di.NombreApellidoPrimeroConfianza = 100

			Else
				sAux2 = Cambiar_H_por_M(Di.NombreApellidoPrimero)
				If Diccionarios.Apellidos.ExisteClave(sAux2) Then
					Di.NombreApellidoPrimero = sAux2
					Di.NombreApellidoPrimeroConfianza = 100
					Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
				Else
					' Bis already holds the repaired value, so the Ñ-to-N test runs on that, not
					' on the raw front reading.
					sNombreApellidoPrimeroCorregido = Di.NombreApellidoPrimeroBis.Replace("Ñ", "N")
					If Diccionarios.Apellidos.ExisteClave(sNombreApellidoPrimeroCorregido) Then
						Di.NombreApellidoPrimero = sNombreApellidoPrimeroCorregido
						Di.NombreApellidoPrimeroConfianza = 100
						Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
					Else
						sNombreApellidoPrimeroCorregido = Diccionarios.Apellidos.ObtenerCorreccion(Di.NombreApellidoPrimero)
						If String.IsNullOrEmpty(sNombreApellidoPrimeroCorregido) Then
							Dim sCorreccionRevertida As String = Diccionarios.Apellidos.ObtenerCorreccion(sAux2)
							If String.IsNullOrEmpty(sCorreccionRevertida) = False Then
								Di.NombreApellidoPrimero = sCorreccionRevertida
								' A correction scores 90, below an exact match. The read before
								' correction is kept in the OCRB field, and it must be copied
								' before Bis is overwritten on the next line.
								Di.NombreApellidoPrimeroOCRB = Di.NombreApellidoPrimeroBis
								Di.NombreApellidoPrimeroBis = sCorreccionRevertida
								Di.NombreApellidoPrimeroConfianza = 90
							End If

						Else
							Di.NombreApellidoPrimero = sNombreApellidoPrimeroCorregido
							Di.NombreApellidoPrimeroOCRB = Di.NombreApellidoPrimeroBis
							Di.NombreApellidoPrimeroBis = sNombreApellidoPrimeroCorregido
							'La recuperacion tiene mucha menor calidad que la corrección
							Di.NombreApellidoPrimeroConfianza = 90
						End If
					End If
				End If
			End If

			' El apellido se encuentra con espacios?
			' Pueden ser varios apellidos o apellidos con articulos
			If Di.NombreApellidoPrimeroConfianza = 25 AndAlso Di.NombreApellidoPrimero.Contains(" ") = True Then
				Dim intConfiamza As Integer = 0
				Dim vLista As String() = Di.NombreApellidoPrimero.Split(New Char() {" "c})
				For K As Integer = 0 To vLista.GetUpperBound(0)
					If (Diccionarios.Apellidos.ExisteClave(vLista(K)) OrElse ModExpresionesRegulares.EsArticulo(vLista(K))) Then
						Di.NombreApellidoPrimeroConfianza = Di.NombreApellidoPrimeroConfianza + cnstConfianza25
						intConfiamza = intConfiamza + 1
					End If
				Next
				If Di.NombreApellidoPrimeroConfianza > cnstConfianza100 OrElse vLista.Length = intConfiamza Then
					Di.NombreApellidoPrimeroConfianza = cnstConfianza100
				Else
					Di.NombreApellidoPrimeroConfianza = Di.NombreApellidoPrimeroConfianza - 1
				End If
			End If

		Else
			' busco la Ñ en el campo Bis
			' y la sustituyo por la N
			IntponS = Di.NombreApellidoPrimeroBis.IndexOf("Ñ")
			If IntponS >= 0 Then
				sAux = Di.NombreApellidoPrimeroBis.Replace("Ñ", "N")
			Else
				sAux = Di.NombreApellidoPrimeroBis
			End If
			If (sAux = Di.NombreApellidoPrimeroOCRB) Then
				' True when Bis has no Ñ or the Ñ is not its last character; a trailing Ñ takes
				' the OCRB spelling for both fields.
				If IntponS < Di.NombreApellidoPrimeroBis.Length - 1 Then
					If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoPrimeroOCRB) Then
						Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroOCRB
						Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimeroOCRB
					Else

						'Se corrige un fallo de H por M
						sNombreApellidoPrimeroOCRB_M = Cambiar_H_por_M(Di.NombreApellidoPrimeroOCRB)
						sNombreApellidoPrimeroBis_M = Cambiar_H_por_M(Di.NombreApellidoPrimeroBis)

						' Equal readings that are not in the dictionary get one more try with H
						' read as M; the early exit sets its own 100.
						If sNombreApellidoPrimeroOCRB_M.Replace(" ", "") = sNombreApellidoPrimeroBis_M.Replace(" ", "") Then
							If Diccionarios.Apellidos.ExisteClave(sNombreApellidoPrimeroOCRB_M.Replace(" ", "")) Then
								Di.NombreApellidoPrimero = sNombreApellidoPrimeroOCRB_M
								Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
								Di.NombreApellidoPrimeroConfianza = 100
								Exit Sub
							End If
						End If

						' son iguales las dos cadenas y se deja el apellido tal y como viene
						' en la cara del frente sin hacer nada en especial
						Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroBis
					End If
				Else
					Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroOCRB
					Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimeroOCRB
				End If
				' son iguales las dos cadenas y se dejan tal y como son
				Di.NombreApellidoPrimeroConfianza = 100

			Else
				sNombreApellidoPrimeroOCRB_M = Cambiar_H_por_M(Di.NombreApellidoPrimeroOCRB)
				sNombreApellidoPrimeroBis_M = Cambiar_H_por_M(Di.NombreApellidoPrimeroBis)
				If sNombreApellidoPrimeroOCRB_M.Replace(" ", "") = sNombreApellidoPrimeroBis_M.Replace(" ", "") Then
					Di.NombreApellidoPrimero = sNombreApellidoPrimeroOCRB_M
					Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
					Di.NombreApellidoPrimeroConfianza = 100

				ElseIf Di.NombreApellidoPrimeroOCRB.IndexOf("N") >= 0 AndAlso _
					   Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoPrimeroOCRB.Replace("N", "Ñ")) Then
					Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroOCRB.Replace("N", "Ñ")
					Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
					Di.NombreApellidoPrimeroConfianza = 100

				Else
					' Busco las cadenas si tienen espacios y las concateno
					' en el caso de que sean iguales sin espacios
					' no escojo 100 ya que el diccionario de apellidos que utilizo no contiene
					' las palabras compuestas por lo tanto prefiero 90

					If sAux.Replace(" ", "") = Di.NombreApellidoPrimeroOCRB Then
						' When Bis had a Ñ, its space-free form is kept so the Ñ survives;
						' otherwise the OCRB spelling is used. The score is 90 unless the result
						' is a dictionary key.
						If IntponS >= 0 Then
							Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroBis.Replace(" ", "")
						Else
							Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroOCRB
						End If
						Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
						Di.NombreApellidoPrimeroConfianza = 90
						If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoPrimero) Then
							Di.NombreApellidoPrimeroConfianza = 100

						End If

					ElseIf sAux.Replace(" ", "") = Di.NombreApellidoPrimeroOCRB.Replace(" ", "") Then
						'Sacar cuando no tengan espacios
						If IntponS >= 0 Then
							Di.NombreApellidoPrimero = ModFuncionesCadenas.IgualarEspacios(Di.NombreApellidoPrimeroBis, Di.NombreApellidoPrimeroOCRB)
						Else
							Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroOCRB
						End If
						Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
						Di.NombreApellidoPrimeroConfianza = 90
						If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoPrimero) Then
							Di.NombreApellidoPrimeroConfianza = 100
						End If

					Else
						' Despite its name, this holds the OCRB first surname from here on.
						sNombreApellidoSegundoCorregido = Di.NombreApellidoPrimeroOCRB
						' A front reading equal to the given name is taken as a mix-up between
						' fields, so the OCRB reading is used at 70. If the OCRB reading equals
						' the given name instead, Bis is used at 100 and its field is left as is.
						If Di.NombreApellidoPrimeroBis.Replace(" ", "") = Di.NombrePropio.Replace(" ", "") Then
							Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroOCRB
							Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
							Di.NombreApellidoPrimeroConfianza = 70
							If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoPrimero) Then
								Di.NombreApellidoPrimeroConfianza = 100
							End If
							Exit Sub

						ElseIf Di.NombreApellidoPrimeroOCRB.Replace(" ", "") = Di.NombrePropio.Replace(" ", "") Then
							Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroBis
							Di.NombreApellidoPrimeroConfianza = 100
							Exit Sub

						Else
							' control de nombres dispares
							Dim vValoresApellido As String()
							' This method only reads a score of 22 here and never sets it. In both
							' 22 branches the OCRB first surname must hold at least two
							' space-separated words, since index 1 is read. The second word moves
							' in front of the OCRB second surname, which is flagged with 22 for
							' DecidirApellidoSegundo.
							If Di.NombreApellidoPrimeroConfianza = 22 AndAlso Di.NombreApellidoPrimeroOCRB.IndexOf(sAux) >= 0 Then
								Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroBis
								Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimeroOCRB
								Di.NombreApellidoPrimeroConfianza = 90
								vValoresApellido = Di.NombreApellidoPrimeroOCRB.Split(New Char() {" "c})
								Di.NombreApellidoSegundoOCRB = vValoresApellido(1) & " " & Di.NombreApellidoSegundoOCRB
								Di.NombreApellidoSegundoConfianza = 22
								Exit Sub

							ElseIf Di.NombreApellidoPrimeroConfianza = 22 AndAlso String.IsNullOrEmpty(Di.NombreApellidoSegundoBis) Then
								vValoresApellido = Di.NombreApellidoPrimeroOCRB.Split(New Char() {" "c})
								Di.NombreApellidoPrimero = vValoresApellido(0)
								Di.NombreApellidoSegundoOCRB = vValoresApellido(1) & " " & Di.NombreApellidoSegundoOCRB
								Di.NombreApellidoSegundoConfianza = 22
								Di.NombreApellidoPrimeroConfianza = 50
								Exit Sub

							ElseIf sAux.IndexOf(Di.NombreApellidoPrimeroOCRB) >= 1 Then
								If IntponS >= 0 Then
									Di.NombreApellidoPrimero = Right(Di.NombreApellidoPrimeroBis, Di.NombreApellidoPrimeroOCRB.Length)
								Else
									Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroOCRB
									Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
								End If
								Di.NombreApellidoPrimeroConfianza = 90
								Exit Sub

							ElseIf sNombreApellidoSegundoCorregido = Di.NombrePropioCaraOCRB And sNombreApellidoSegundoCorregido <> Di.NombrePropio Then
								Di.NombreApellidoPrimero = sNombreApellidoSegundoCorregido
								Di.NombreApellidoPrimeroBis = sNombreApellidoSegundoCorregido
								Di.NombreApellidoPrimeroConfianza = 90
								Exit Sub

							ElseIf Diccionarios.Apellidos.ExisteClave(sNombreApellidoSegundoCorregido) Then
								'9
								Di.NombreApellidoPrimero = sNombreApellidoSegundoCorregido
								Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
								Di.NombreApellidoPrimeroConfianza = 100
								Exit Sub

							ElseIf sAux = Di.NombreApellidoSegundoOCRB AndAlso Di.NombreApellidoPrimeroOCRB <> Di.NombreApellidoSegundoOCRB Then
								'Apellido1 falso SEGUNDO OCRB
								sAux2 = Diccionarios.Apellidos.ObtenerCorreccion(sNombreApellidoSegundoCorregido)
								If String.IsNullOrEmpty(sAux2) Then
									Di.NombreApellidoPrimero = sNombreApellidoSegundoCorregido
									Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
									Di.NombreApellidoPrimeroConfianza = 90
									Exit Sub
								Else
									Di.NombreApellidoPrimero = sAux2
									Di.NombreApellidoPrimeroBis = sAux2
									Di.NombreApellidoPrimeroConfianza = 100
									Exit Sub
								End If

							ElseIf Diccionarios.Apellidos.ExisteClave(sAux) Then
								Di.NombreApellidoPrimero = sAux
								Di.NombreApellidoPrimeroBis = sAux
								Di.NombreApellidoPrimeroConfianza = 100
								Exit Sub

							ElseIf Diccionarios.Apellidos.ExisteClave(sNombreApellidoPrimeroBis_M) Then
								Di.NombreApellidoPrimero = sNombreApellidoPrimeroBis_M
								Di.NombreApellidoPrimeroBis = sNombreApellidoPrimeroBis_M
								Di.NombreApellidoPrimeroConfianza = 100
								Exit Sub
							Else
								sNombreApellidoPrimeroBis_M = Cambiar_H_por_M(Di.NombreApellidoPrimeroBis)
								If Diccionarios.Apellidos.ExisteClave(sNombreApellidoPrimeroBis_M) Then
									Di.NombreApellidoPrimero = sNombreApellidoPrimeroBis_M
									Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
									Di.NombreApellidoPrimeroConfianza = 100
									Exit Sub
								End If

								' Se devuelve el nombre una vez tiene una única corrección
								'despues buscar en la tabla el nombre más cercano
								sAux2 = Diccionarios.Apellidos.ObtenerCorreccion(sNombreApellidoSegundoCorregido)
								If String.IsNullOrEmpty(sAux2) Then
									sNombreApellidoPrimeroCorregido = Diccionarios.Apellidos.ObtenerCorreccion(sAux)

									If String.IsNullOrEmpty(sNombreApellidoPrimeroCorregido) Then
										' Cuando el bis tiene mas caracteres que en la OCRB
										' Activar el control
										If sAux.Replace(" ", "").Length > sNombreApellidoSegundoCorregido.Replace(" ", "").Length _
											AndAlso _
											(String.IsNullOrEmpty(Di.NombreApellidoSegundoOCRB) = False AndAlso _
											 Di.NombreApellidoPrimeroBis.Contains(Di.NombreApellidoSegundoOCRB) = False AndAlso _
											 EsDomiclioPadresLeidoConEspacios(Di.NombreApellidoPrimeroBis) = False AndAlso _
											 EsCadenaSoloLetrasNombresValidos(Di.NombreApellidoPrimeroBis) = True) Then

											Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroBis
											Di.NombreApellidoPrimeroBis = sNombreApellidoSegundoCorregido
											Di.NombreApellidoPrimeroConfianza = 50

										Else
											' Otherwise the OCRB reading is the value at 50. The
											' Bis field keeps the OCRB reading when it contains
											' the front one, is two or more characters longer, or
											' the front reading contains the OCRB second surname.
											' Otherwise it keeps the Ñ-free front reading, unless
											' that fails the letters or address check.
											If EsCadenaSoloLetrasNombresValidos(sNombreApellidoSegundoCorregido) Then

												Di.NombreApellidoPrimero = sNombreApellidoSegundoCorregido
												'Se escoge la cadena OCRB cuando es la misma cadena pero con más espacios
												If sNombreApellidoSegundoCorregido.Contains(sAux.Replace(" ", "")) _
													OrElse sNombreApellidoSegundoCorregido.Length - sAux.Length >= 2 _
													OrElse (String.IsNullOrEmpty(Di.NombreApellidoSegundoOCRB) = False AndAlso Di.NombreApellidoPrimeroBis.Contains(Di.NombreApellidoSegundoOCRB) = True) _
													Then

													Di.NombreApellidoPrimeroBis = sNombreApellidoSegundoCorregido
												Else
													If EsCadenaSoloLetrasNombresValidos(Di.NombreApellidoPrimeroBis) = False OrElse EsDomiclioPadresLeidoConEspacios(Di.NombreApellidoPrimeroBis) Then
														Di.NombreApellidoPrimeroBis = sNombreApellidoSegundoCorregido
													Else
														Di.NombreApellidoPrimeroBis = sAux
													End If

												End If
												Di.NombreApellidoPrimeroConfianza = 50
											Else
												Di.NombreApellidoPrimero = Di.NombreApellidoPrimeroBis
												Di.NombreApellidoPrimeroConfianza = 50
											End If


										End If

									Else
										Di.NombreApellidoPrimero = sNombreApellidoPrimeroCorregido
										Di.NombreApellidoPrimeroBis = sNombreApellidoSegundoCorregido
										Di.NombreApellidoPrimeroConfianza = 80
									End If

								Else
									Di.NombreApellidoPrimero = sAux2
									Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
									Di.NombreApellidoPrimeroConfianza = 100
								End If


							End If

						End If
					End If

				End If
			End If

		End If
	End Sub

	''' <summary>
	''' Toma una decision del valor segundo apellido
	''' </summary>
	''' <param name="Di"></param>
	''' <remarks></remarks>
	Public Sub DecidirApellidoSegundo(ByRef Di As obmezaDocumentoIdentidad)

		' Reads NombreApellidoPrimero, NombreApellidoPrimeroBis, NombrePropio and the 22 flag, so
		' both other decisions must run first. In the two-reading branch NombrePropio and
		' NombreApellidoPrimeroBis must not be Nothing.
		Dim sAux As String = ""
		Dim sAux2 As String = ""
		Dim sAuxOCRB As String = ""
		Dim IntponS As Integer
		Dim sNombreApellidoSegundoOCRB_M As String = ""
		Dim sNombreApellidoSegundoBis_M As String = ""
		Dim sNombreApellidoSegundoCorregido As String = ""


		If String.IsNullOrEmpty(Di.NombreApellidoSegundoBis) And String.IsNullOrEmpty(Di.NombreApellidoSegundoOCRB) Then
			'Corresponde en caso de un NIE con solo un apellido.
			Di.NombreApellidoSegundo = ""
			Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
			Di.NombreApellidoSegundoConfianza = 0

		ElseIf String.IsNullOrEmpty(Di.NombreApellidoSegundoBis) Then
			' OCRB reading only: just an exact match and a dictionary correction, with no H-to-M
			' or Ñ retries; an unmatched value stays at 25.
			Di.NombreApellidoSegundo = ArreglarPosibleLetras(Di.NombreApellidoSegundoOCRB)
			Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo

			Di.NombreApellidoSegundoConfianza = 25
			If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundo) Then
				Di.NombreApellidoSegundoConfianza = 100
			Else
				sNombreApellidoSegundoCorregido = Diccionarios.Apellidos.ObtenerCorreccion(Di.NombreApellidoSegundo)
				If String.IsNullOrEmpty(sNombreApellidoSegundoCorregido) = False Then
					Di.NombreApellidoSegundo = sNombreApellidoSegundoCorregido
					Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
					Di.NombreApellidoSegundoConfianza = 100
				End If
			End If

		ElseIf String.IsNullOrEmpty(Di.NombreApellidoSegundoOCRB) Then
			'Se le aplica un tratamiento en cuanto a sílabas consecutivas y el inicio de las palabras
			Di.NombreApellidoSegundo = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarSilabas(Di.NombreApellidoSegundoBis)))

			'El segundo apellido leido puede ser el final del primer apellido o el inicio del nombre propio
			If (String.IsNullOrEmpty(Di.NombreApellidoPrimero) = False AndAlso Di.NombreApellidoPrimero.EndsWith(Di.NombreApellidoSegundo)) OrElse _
			   (String.IsNullOrEmpty(Di.NombrePropio) = False AndAlso Di.NombrePropio.StartsWith(Di.NombreApellidoSegundo) AndAlso _
				ModProcesarDocumentos.glProcesarUnaSolaCaraAnverso = False) Then
				' A front second surname that repeats the end of the first surname, or the start
				' of the given name, is taken as spill-over from that field. The given-name test
				' applies only when ModProcesarDocumentos.glProcesarUnaSolaCaraAnverso is False.
				' The value is kept at 100 only as a dictionary surname on a document other than
				' ePermisoResidencia; otherwise it is cleared at 0.
				If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundo) AndAlso Di.TipoDeDocumento <> obmezaTipoDocumento.ePermisoResidencia Then
					Di.NombreApellidoSegundoConfianza = 100
					Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
				Else
					Di.NombreApellidoSegundo = ""
					Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
					Di.NombreApellidoSegundoConfianza = 0
				End If
				Exit Sub
			End If

			Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
			Di.NombreApellidoSegundoConfianza = 25

			If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundo) Then
				Di.NombreApellidoSegundoConfianza = 100
			Else
				'Si es un NIE y el segundo apellido coincide con el primero no hay segundo apellido
				If (Di.TipoDeDocumento = obmezaTipoDocumento.NIE OrElse _
					Di.TipoDeDocumento = obmezaTipoDocumento.NIEAntiguo OrElse _
					Di.TipoDeDocumento = obmezaTipoDocumento.Extranjero) AndAlso _
				  Di.NombreApellidoPrimero = Di.NombreApellidoSegundoBis Then
					' For NIE, NIEAntiguo and Extranjero, a second surname equal to the first
					' means there is none; the empty result scores 100.
					Di.NombreApellidoSegundo = ""
					Di.NombreApellidoSegundoBis = ""
					Di.NombreApellidoSegundoConfianza = 100
					Exit Sub
				End If

				sNombreApellidoSegundoOCRB_M = Cambiar_H_por_M(Di.NombreApellidoSegundo)
				If Diccionarios.Apellidos.ExisteClave(sNombreApellidoSegundoOCRB_M) Then
					Di.NombreApellidoSegundo = sNombreApellidoSegundoOCRB_M
					Di.NombreApellidoSegundoConfianza = 100
					Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
				Else
					sAux2 = Di.NombreApellidoSegundoBis.Replace("Ñ", "N")
					If Diccionarios.Apellidos.ExisteClave(sAux2) Then
						Di.NombreApellidoSegundo = sAux2
						Di.NombreApellidoSegundoConfianza = 100
						Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
					Else
						'Si no existe en el diccionario se intenta corregir
						sNombreApellidoSegundoCorregido = Diccionarios.Apellidos.ObtenerCorreccion(Di.NombreApellidoSegundo)
						If String.IsNullOrEmpty(sNombreApellidoSegundoCorregido) Then
							' As with the plain correction, the read before correction is kept in
							' the OCRB field.
							sAux2 = Diccionarios.Apellidos.ObtenerCorreccion(sNombreApellidoSegundoOCRB_M)
							If String.IsNullOrEmpty(sAux2) = False Then
								Di.NombreApellidoSegundo = sAux2
								Di.NombreApellidoSegundoOCRB = Di.NombreApellidoSegundoBis
								Di.NombreApellidoSegundoBis = sAux2
								Di.NombreApellidoSegundoConfianza = 90
							End If

						Else
							Di.NombreApellidoSegundo = sNombreApellidoSegundoCorregido
							' The read before correction is kept in the OCRB field.
							Di.NombreApellidoSegundoOCRB = Di.NombreApellidoSegundoBis
							Di.NombreApellidoSegundoBis = sNombreApellidoSegundoCorregido
							Di.NombreApellidoSegundoConfianza = 90
						End If
					End If
				End If
			End If

			' El apellido se encuentra con espacios?
			' Pueden ser varios apellidos o apellidos con articulos
			If Di.NombreApellidoSegundoConfianza = 25 AndAlso Di.NombreApellidoSegundo.Contains(" ") = True Then
				Dim intConfiamza As Integer = 0
				Dim vLista As String() = Di.NombreApellidoSegundo.Split(New Char() {" "c})
				For K As Integer = 0 To vLista.GetUpperBound(0)
					If (Diccionarios.Apellidos.ExisteClave(vLista(K)) OrElse ModExpresionesRegulares.EsArticulo(vLista(K))) Then
						Di.NombreApellidoSegundoConfianza = Di.NombreApellidoSegundoConfianza + cnstConfianza25
						intConfiamza = intConfiamza + 1
					End If
				Next
				If Di.NombreApellidoSegundoConfianza > cnstConfianza100 OrElse vLista.Length = intConfiamza Then
					Di.NombreApellidoSegundoConfianza = cnstConfianza100
				Else
					Di.NombreApellidoSegundoConfianza = Di.NombreApellidoSegundoConfianza - 1
				End If
			End If

		Else
			' busco la Ñ en el campo Bis y la sustituyo por la N
			IntponS = Di.NombreApellidoSegundoBis.IndexOf("Ñ")
			If IntponS >= 0 Then
				'El IntponS posicion de la "Ñ"
				sAux = Di.NombreApellidoSegundoBis.Replace("Ñ", "N")
			Else
				' With no Ñ, IntponS is 0 rather than -1, so the test below holds for any Bis of
				' two or more characters. A one-character Bis, or a Ñ in last place, takes the
				' OCRB spelling.
				IntponS = 0
				sAux = Di.NombreApellidoSegundoBis
			End If
			If (sAux = Di.NombreApellidoSegundoOCRB) Then
				If IntponS < Di.NombreApellidoSegundoBis.Length - 1 Then
					If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundoOCRB) Then
						Di.NombreApellidoSegundo = Di.NombreApellidoSegundoOCRB
						Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundoOCRB

					Else
						' son iguales las dos cadenas y se deja el apellido tal y como viene
						' en la cara del frente sin hacer nada en especial
						Di.NombreApellidoSegundo = Di.NombreApellidoSegundoBis
					End If
				Else
					Di.NombreApellidoSegundo = Di.NombreApellidoSegundoOCRB
					Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundoOCRB
				End If

				'En el caso de que este a 22 se actualiza el primer apellido
				If Di.NombreApellidoSegundoConfianza = cnstConfianza22 Then
					Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
				End If
				Di.NombreApellidoSegundoConfianza = 100
			Else
				' A front second surname equal to the first surname, directly or with H read as M,
				' repeats that field. The OCRB reading is used at 90, or at 100 as a dictionary
				' key.
				If Di.NombreApellidoPrimeroBis.Replace(" ", "") = Di.NombreApellidoSegundoBis.Replace(" ", "") OrElse _
				   Di.NombreApellidoPrimero.Replace(" ", "") = Cambiar_H_por_M(Di.NombreApellidoSegundoBis.Replace(" ", "")) Then
					Di.NombreApellidoSegundo = Di.NombreApellidoSegundoOCRB
					Di.NombreApellidoSegundoConfianza = 90
					Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
					If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundo) Then
						Di.NombreApellidoSegundoConfianza = 100
					End If

				ElseIf Di.NombrePropio.Replace(" ", "") = Di.NombreApellidoSegundoBis.Replace(" ", "") OrElse _
					   Di.NombrePropio.Replace(" ", "") = Cambiar_H_por_M(Di.NombreApellidoSegundoBis.Replace(" ", "")) OrElse _
					   Di.NombreApellidoSegundoBis.Replace(" ", "") = Cambiar_H_por_M(Di.NombrePropio.Replace(" ", "")) Then
					'La primera comparacion es entre BIS sin espacios y el nombre propio sin espacios
					If Di.NombreApellidoSegundoOCRB = Di.NombreApellidoPrimeroBis.Replace("Ñ", "N") Then
						' The front second surname is the given name. If the OCRB second surname
						' matches the front first surname, the front fields were shifted: that
						' value becomes the second surname and the first-surname Bis is reset.
						Di.NombreApellidoSegundo = Di.NombreApellidoPrimeroBis
						Di.NombreApellidoPrimeroBis = Di.NombreApellidoPrimero
						Di.NombreApellidoSegundoConfianza = 90
						Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo

					Else
						' al reves
						Di.NombreApellidoSegundo = Di.NombreApellidoSegundoOCRB
						Di.NombreApellidoSegundoConfianza = 90
						Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
					End If

					If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundo) Then
						Di.NombreApellidoSegundoConfianza = 100
					End If
				Else
					' Refinamiento entre dos cadenas que tienen una letra distinta
					sNombreApellidoSegundoOCRB_M = Cambiar_H_por_M(Di.NombreApellidoSegundoOCRB)
					sNombreApellidoSegundoBis_M = Cambiar_H_por_M(Di.NombreApellidoSegundoBis)
					' busco la H en las cadenas y las comparo
					' Si coinciden se devuelve el valor con confianza 100 y se sustituyen las H por M
					If sNombreApellidoSegundoOCRB_M.Replace(" ", "") = sNombreApellidoSegundoBis_M.Replace(" ", "") Then
						Di.NombreApellidoSegundo = sNombreApellidoSegundoOCRB_M
						Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
						Di.NombreApellidoSegundoConfianza = 100
					Else
						' The OCRB reading lies inside the front one. The longer front value wins
						' only as a dictionary key, then the OCRB value as a key, else the front
						' value at 90.
						If Di.NombreApellidoSegundoBis.IndexOf(Di.NombreApellidoSegundoOCRB) >= 0 Then
							'no es necesario llamar a las corecciones de nombres antes
							'de ponerlo como valor bueno
							If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundoBis) Then
								Di.NombreApellidoSegundo = Di.NombreApellidoSegundoBis
								Di.NombreApellidoSegundoConfianza = 100
							Else
								If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundoOCRB) Then
									Di.NombreApellidoSegundo = Di.NombreApellidoSegundoOCRB
									Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
									Di.NombreApellidoSegundoConfianza = 100

								Else
									Di.NombreApellidoSegundo = Di.NombreApellidoSegundoBis
									Di.NombreApellidoSegundoConfianza = 90
								End If
							End If
						Else
							' sAux is reused for the front reading repaired without
							' ArreglarSilabas: Ñ-free in sAux, with Ñ in sAux2.
							sAux = Di.NombreApellidoSegundoBis
							'Para recuperar el nombre completo hay que quitar los espacios de la palabra cortada
							sAux2 = ArreglarPosibleLetras(ArreglarInicioNombres(sAux))
							sAux = sAux2.Replace("Ñ", "N")
							If sAux.Replace(" ", "") = Di.NombreApellidoSegundoOCRB.Replace(" ", "") Then
								Di.NombreApellidoSegundo = Di.NombreApellidoSegundoOCRB
								Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
								Di.NombreApellidoSegundoConfianza = 90
								If Diccionarios.Apellidos.ExisteClave(Di.NombreApellidoSegundo) Then
									Di.NombreApellidoSegundoConfianza = 100
								End If

							Else
								' control de nombres dispares
								sAuxOCRB = ArreglarPosibleLetras(Di.NombreApellidoSegundoOCRB)
								' The OCRB second surname matches the Ñ-free front first surname
								' but not the decided one, so the front first surname is taken at
								' 50. And evaluates both sides.
								If sAuxOCRB = Di.NombreApellidoPrimeroBis.Replace("Ñ", "N") And sAuxOCRB <> Di.NombreApellidoPrimero Then
									Di.NombreApellidoSegundo = Di.NombreApellidoPrimeroBis
									Di.NombreApellidoSegundoConfianza = 50

								ElseIf Di.NombreApellidoSegundoConfianza = 22 And sAux.IndexOf(" ") < 0 Then
									Di.NombreApellidoSegundo = sAuxOCRB
									Di.NombreApellidoSegundoBis = sAux2
									Di.NombreApellidoSegundoConfianza = 90
								ElseIf Diccionarios.Apellidos.ExisteClave(sAuxOCRB) Then
									Di.NombreApellidoSegundo = sAuxOCRB
									Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
									Di.NombreApellidoSegundoConfianza = 100
								ElseIf Diccionarios.Apellidos.ExisteClave(sAux2) Then
									Di.NombreApellidoSegundo = sAux2
									Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
									Di.NombreApellidoSegundoConfianza = 100

								ElseIf Diccionarios.Apellidos.ExisteClave(sNombreApellidoSegundoBis_M) Then
									Di.NombreApellidoSegundo = sNombreApellidoSegundoBis_M
									Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
									Di.NombreApellidoSegundoConfianza = 100
								Else
									'Si las dos cadenas coinciden hasta el primer espacio de la OCRB
									'se comprueba el apellido sin articulos
									Dim intPosEspacio As Integer = sAuxOCRB.IndexOf(" ")
									' sAux has sAux2's length because Ñ-to-N keeps length, so the
									' length test also covers the Substring on sAux. One space is
									' put back at the OCRB position, e.g. "DELATORRE" with the
									' OCRB space at 2 becomes "DE LATORRE".
									If intPosEspacio > 0 And sAux2.Length >= intPosEspacio AndAlso sAux.Substring(0, intPosEspacio) = sAuxOCRB.Substring(0, intPosEspacio) Then
										Dim sSinArticulos As String = ModExpresionesRegulares.CadenasSinArticulos(sAux2)
										If Diccionarios.Apellidos.ExisteClave(sSinArticulos) Then
											Di.NombreApellidoSegundo = sAux2.Insert(intPosEspacio, " ")
											Di.NombreApellidoSegundoBis = sAuxOCRB
											Di.NombreApellidoSegundoConfianza = 100
										Else
											sSinArticulos = ModExpresionesRegulares.CadenasSinArticulos(sAuxOCRB)
											If Diccionarios.Apellidos.ExisteClave(sSinArticulos) Then
												Di.NombreApellidoSegundo = sAuxOCRB
												Di.NombreApellidoSegundoBis = sAuxOCRB
												Di.NombreApellidoSegundoConfianza = 100
											Else
												Di.NombreApellidoSegundo = sAux2.Insert(intPosEspacio, " ")
												Di.NombreApellidoSegundoBis = sAuxOCRB
												Di.NombreApellidoSegundoConfianza = 50
											End If
										End If

									Else
										sNombreApellidoSegundoBis_M = Cambiar_H_por_M(sAux2)
										If Diccionarios.Apellidos.ExisteClave(sNombreApellidoSegundoBis_M) Then
											Di.NombreApellidoSegundo = sNombreApellidoSegundoBis_M
											Di.NombreApellidoSegundoBis = sAuxOCRB
											Di.NombreApellidoSegundoConfianza = 100
										Else
											' Corrections score 80; a correction of the front
											' reading keeps the OCRB reading in the Bis field.
											sNombreApellidoSegundoCorregido = Diccionarios.Apellidos.ObtenerCorreccion(sAuxOCRB)
											If String.IsNullOrEmpty(sNombreApellidoSegundoCorregido) Then
												sNombreApellidoSegundoCorregido = Diccionarios.Apellidos.ObtenerCorreccion(sAux2)
												If String.IsNullOrEmpty(sNombreApellidoSegundoCorregido) Then
													'Cuando el bis tiene mas caracteres que la OCRB
													If sAux.Replace(" ", "").Length > sAuxOCRB.Replace(" ", "").Length AndAlso EsCadenaSoloLetrasNombresValidos(sAux2) Then
														Di.NombreApellidoSegundo = sAux2
														Di.NombreApellidoSegundoBis = sAuxOCRB
														Di.NombreApellidoSegundoConfianza = 50
													Else
														Di.NombreApellidoSegundo = sAuxOCRB
														If EsCadenaSoloLetrasNombresValidos(sAuxOCRB) Then
															Di.NombreApellidoSegundoBis = sAuxOCRB
														Else
															Di.NombreApellidoSegundoBis = sAux2
														End If
														Di.NombreApellidoSegundoConfianza = 50
													End If
												Else
													Di.NombreApellidoSegundo = sNombreApellidoSegundoCorregido
													Di.NombreApellidoSegundoBis = sAuxOCRB
													Di.NombreApellidoSegundoConfianza = 80
												End If
											Else
												Di.NombreApellidoSegundo = sNombreApellidoSegundoCorregido
												Di.NombreApellidoSegundoBis = Di.NombreApellidoSegundo
												Di.NombreApellidoSegundoConfianza = 80
											End If
										End If
									End If
								End If

							End If
						End If
					End If
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' TOMA DE DECISIONES SEXO
	''' </summary>
	''' <param name="DI"></param>
	''' <remarks></remarks>
	Public Sub DecidirSexo(ByRef DI As obmezaDocumentoIdentidad)

		' si son distintos verifica con la Ñ
		If String.IsNullOrEmpty(DI.SexoCaraB) And String.IsNullOrEmpty(DI.SexoOCRB) Then
			' No reading: Femenino with 0, so the value means nothing unless the score is above 0.
			DI.Sexo = obmezaSexo.Femenino
			DI.SexoConfianza = 0

		Else

			If String.IsNullOrEmpty(DI.SexoCaraB) Then
				DI.SexoOCRB = DI.SexoOCRB.Replace("H", "M").Replace("4", "F").Replace(" ", "").Replace("Ñ", "M")

				If DI.SexoOCRB = "F" OrElse DI.SexoOCRB = "I" Then 'Se incluye la letra "I" que corresponde al fallo de lectura "F|J"
					DI.Sexo = obmezaSexo.Femenino
					DI.SexoConfianza = cnstConfianza100

				ElseIf DI.SexoOCRB = "M" Then
					DI.Sexo = obmezaSexo.Masculino
					DI.SexoConfianza = cnstConfianza100
				Else
					' Cuando el sexo se ha detectado como erroneo.
					DI.Sexo = obmezaSexo.Masculino
					DI.SexoConfianza = 0
				End If


			Else
				If String.IsNullOrEmpty(DI.SexoOCRB) Then
					' With the front face only, scores never exceed 50. "MF" or "F" give Femenino;
					' "M", "V" or "VM" give Masculino. Ñ is not mapped here.
					DI.SexoCaraB = DI.SexoCaraB.Replace("H", "M").Replace("4", "F").Replace(" ", "")

					If DI.SexoCaraB = "MF" OrElse DI.SexoCaraB = "F" Then
						DI.Sexo = obmezaSexo.Femenino
						DI.SexoConfianza = cnstConfianza50

					ElseIf DI.SexoCaraB = "M" OrElse DI.SexoCaraB = "V" OrElse DI.SexoCaraB = "VM" Then
						DI.Sexo = obmezaSexo.Masculino
						DI.SexoConfianza = cnstConfianza50

					Else
						' Cuando el sexo se ha detectado como erroneo.
						DI.Sexo = obmezaSexo.Masculino
						DI.SexoConfianza = 0

					End If

				Else
					DI.SexoCaraB = DI.SexoCaraB.Replace("H", "M").Replace("4", "F").Replace(" ", "").Replace("Ñ", "M")
					' Unlike the front value, the OCRB value here does not map 4 to F.
					DI.SexoOCRB = DI.SexoOCRB.Replace("H", "M").Replace(" ", "").Replace("Ñ", "M")


					' Branches are tried in order and the first match wins. E.g. front "M" with
					' OCRB "M" skips this one and gives Masculino 100; front "MF" with OCRB "M"
					' gives Masculino 50. An unreadable front gives Masculino 100 with OCRB "M",
					' but Femenino 0 with OCRB "F".
					If (DI.SexoCaraB = "M" OrElse DI.SexoCaraB = "MF") And DI.SexoOCRB = "F" Then
						DI.Sexo = obmezaSexo.Femenino
						DI.SexoConfianza = cnstConfianza100

					ElseIf (DI.SexoCaraB = "V" OrElse DI.SexoCaraB = "VM" OrElse DI.SexoCaraB = "M") And DI.SexoOCRB = "M" Then
						DI.Sexo = obmezaSexo.Masculino
						DI.SexoConfianza = cnstConfianza100

					ElseIf (DI.SexoCaraB = "F" OrElse DI.SexoCaraB = "MF") And DI.SexoOCRB = "F" Then
						DI.Sexo = obmezaSexo.Femenino
						DI.SexoConfianza = cnstConfianza100

					ElseIf (DI.SexoCaraB = "M" OrElse DI.SexoCaraB = "MF") And (DI.SexoOCRB <> "M" And DI.SexoOCRB <> "H") Then
						DI.Sexo = obmezaSexo.Femenino
						DI.SexoConfianza = cnstConfianza50

					ElseIf (DI.SexoCaraB = "V" OrElse DI.SexoCaraB = "MF") And DI.SexoOCRB <> "F" Then
						DI.Sexo = obmezaSexo.Masculino
						DI.SexoConfianza = cnstConfianza50

					ElseIf DI.SexoCaraB <> "V" And DI.SexoCaraB = "VM" And DI.SexoOCRB = "F" Then
						DI.Sexo = obmezaSexo.Femenino
						DI.SexoConfianza = cnstConfianza50

					ElseIf DI.SexoCaraB <> "M" And DI.SexoCaraB <> "MF" And (DI.SexoOCRB = "M" Or DI.SexoOCRB = "H") Then
						DI.Sexo = obmezaSexo.Masculino
						DI.SexoConfianza = cnstConfianza100

						' El caso de Hombre inexistente genera un error
						' sin embargo su existencia indica que la validacion de la cara siempre prima
						' por lo tanto para que la H sea buena es necesario verificarlo
					ElseIf DI.SexoCaraB = "H" Or DI.SexoOCRB = "H" Then
						DI.Sexo = obmezaSexo.Masculino
						DI.SexoConfianza = 0

					ElseIf DI.SexoCaraB = "F" Or DI.SexoOCRB = "F" Then
						DI.Sexo = obmezaSexo.Femenino
						DI.SexoConfianza = 0
					ElseIf DI.SexoCaraB <> "M" And DI.SexoCaraB <> "MF" And DI.SexoCaraB <> "V" And DI.SexoCaraB = "VM" And (DI.SexoOCRB <> "M" And DI.SexoOCRB <> "F") Then
						DI.Sexo = obmezaSexo.Femenino
						DI.SexoConfianza = 0

					Else
						' Cuando el sexo se ha detectado como erroneo.
						DI.Sexo = obmezaSexo.Femenino
						DI.SexoConfianza = 0
					End If

				End If
			End If

		End If

	End Sub

	''' <summary>
	'''  Calcula el digito de control
	''' </summary>
	''' <param name="strCampoValidar"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CalcularDigitoControlCampoOCRB(ByVal strCampoValidar As String) As Integer

		'Variables locales
		On Error GoTo ErrorHandler

		Dim lngPos As Integer, strValor As String, intValor As Integer, lngAsc As Integer
		Dim lngI As Integer, lngSuma As Integer
		Dim intLongitud As Integer = -1

		' Empty input, or any character other than A to Z or 0 to 9 after UCase (including '<'),
		' leaves through Exit Function before a value is assigned. The result is then 0, the same
		' as a computed digit 0.
		If strCampoValidar = "" Then Exit Function
		' Weights repeat by position: position 0 uses 7, 1 uses 3, 2 uses 1, and position 3 uses 7
		' again.
		Dim intPonderacion(2) As Integer
		intPonderacion(0) = 7
		intPonderacion(1) = 3
		intPonderacion(2) = 1
		strCampoValidar = UCase(strCampoValidar)
		'Calcula la suma
		lngI = 0
		lngSuma = 0

		For lngPos = 0 To Len(strCampoValidar) - 1 'lngpos va de 0 .. LONGITUD-1
			intValor = 0
			strValor = Mid(strCampoValidar, lngPos + 1, 1)
			lngAsc = Asc(strValor)

			If lngAsc >= 48 And lngAsc <= 57 Then   'Es un número
				intValor = lngAsc - 48
				intValor = intValor * intPonderacion(lngPos Mod 3)
				' Me interesa que en el módulo me de 0 cuando es la primera pos, que esta en la posicion 0
				lngSuma = lngSuma + intValor

			ElseIf lngAsc >= 65 And lngAsc <= 90 Then 'Es una letra
				' Letters count from 0 here (A = 0, Z = 25), unlike
				' CalcularDigitoControlMRZ_Pasaportes, where A = 10.
				intValor = lngAsc - 65
				intValor = intValor * intPonderacion(lngPos Mod 3)
				' Me interesa que en el módulo me de 0 cuando es la primera pos, que esta en la posicion 0
				lngSuma = lngSuma + intValor

			Else
				Exit Function
			End If

		Next


		'Calcula el digito de control
		intLongitud = Int(Right(Trim(Str(lngSuma)), 1))

' The digit is the last decimal digit of the sum, i.e. the sum mod 10; Str puts a space before a
' non-negative number, hence the Trim. E.g. "12" gives 1×7 + 2×3 = 13, so digit 3. A runtime error
' also lands here through ErrorHandler, and returns -1 if it came before the digit was taken.
reintento:
		On Error Resume Next
		CalcularDigitoControlCampoOCRB = intLongitud
		Exit Function

ErrorHandler:
		Resume reintento

	End Function

	''' <summary>
	''' Calcula el digito de control
	''' </summary>
	''' <param name="strCampoValidar"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CalcularDigitoControlMRZ_Pasaportes(ByVal strCampoValidar As String) As Integer

		'Variables locales
		Dim intLongitud As Integer = -1

		Try
			' Empty input gives -1.
			If strCampoValidar = "" Then Return intLongitud

			Dim lngPos As Integer, strValor As String, intValor As Integer, lngAsc As Integer
			Dim lngSuma As Single
			Dim intPonderacion(2) As Integer

			intPonderacion(0) = 7
			intPonderacion(1) = 3
			intPonderacion(2) = 1

			strCampoValidar = UCase(strCampoValidar)

			'Calcula la suma
			lngSuma = 0

			For lngPos = 0 To Len(strCampoValidar) - 1 'lngpos va de 0 .. LONGITUD-1 
				intValor = 0
				strValor = Mid(strCampoValidar, lngPos + 1, 1)
				lngAsc = Asc(strValor)
				If lngAsc >= 48 And lngAsc <= 57 Then   'Es un numero
					intValor = lngAsc - 48
					intValor = intValor * intPonderacion(lngPos Mod 3)
					lngSuma = lngSuma + intValor
				ElseIf lngAsc >= 65 And lngAsc <= 90 Then 'Es una letra
					' E.g. "L" is 76 − 65 + 10 = 21.
					intValor = lngAsc - 65 + 1 + 9 'Saca 65 para situar A en 0 y despues aniade 10 ya que A tiene el valor 10
					intValor = intValor * intPonderacion(lngPos Mod 3)
					lngSuma = lngSuma + intValor
				ElseIf strValor <> "<" Then
					Return intLongitud
				End If
			Next

			' The sum is divided by 10 and the last character of its text is the tenths digit, so
			' the result is the sum mod 10. E.g. 143 becomes 14.3, giving 3; 140 becomes 14 with
			' no fraction, giving 0.
			lngSuma = lngSuma / 10

			If lngSuma - Int(lngSuma) > 0 Then
				intLongitud = Int(lngSuma.ToString().Trim.Substring(lngSuma.ToString.Length - 1, 1))
			Else
				intLongitud = 0
			End If
			Return intLongitud

		Catch ex As Exception

		End Try
		' An exception inside the Try ends here with -1.
		Return intLongitud

	End Function

End Module
