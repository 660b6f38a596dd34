Imports Lorvivex.DigiIdentidad.Entidades
Imports Lorvivex.DigiIdentidad.Entidades.My.Resources

Friend Class Class_ePResidenciaObtenerDatos

	''' <summary>
	''' Record that every method reads and writes. It is set once in the constructor, so running the
	''' front-face and back-face parsers on one instance gathers both faces into the same object,
	''' and a later call overwrites fields that an earlier one filled.
	''' </summary>
	Private Property _DNI As obmezaDocumentoIdentidad
	''' <summary>
	''' Text that followed the date on the last line AsignarFecha_Provincia_Expededicion accepted;
	''' for example "01022020 MADRID" leaves "MADRID". It starts empty and is replaced only when
	''' another line is accepted, so the fallback always uses the most recently accepted line.
	''' </summary>
	Private Property _ProvinciaExpedicion As String = ""

	Sub New(ByVal DNI As Object)
		' CType raises InvalidCastException for any object that is not a
		' obmezaDocumentoIdentidad.
		_DNI = CType(DNI, obmezaDocumentoIdentidad)
	End Sub

	''' <summary>
	''' Front-face parser. The number of lines picks the layout. Fewer than 3 lines means too little
	''' was read, exactly 3 is the fixed layout without a given-name line, and 4 or more are scanned
	''' line by line. In the scan the first substantial line is the name line, an early line is the
	''' sex/country/birth line and a later one is the expiry. NumPasada lets a caller retry a short
	''' read, and exceptions are swallowed, so Codigo stays Correcto with whatever fields were
	''' already filled.
	''' </summary>
	Public Function ObtenerDatos_ePResidenciaA(ByVal arrOCRLimp() As String, Optional ByVal NumPasada As Integer = 1) As Resultado

		Dim objResultado As New Resultado
		Dim strLinea As String = ""
		objResultado.Codigo = EResultado.Correcto
		Dim intFinTituloCaraA As Integer = 0
		Dim bFechaBCodificada As Boolean = False
		Dim i = 0
		Dim Col As New Collection
		Dim cad = ""

		Try

			' With 1 or 2 lines, the first pass reports ErrorOCR so the caller can run another OCR
			' pass. Any later pass keeps Correcto and only tries the last line as an expiry date,
			' leaving the name fields untouched; for example, 2 lines on pass 2 read only
			' arrOCRLimp(1).
			If arrOCRLimp.Length < 3 Then 'normalmente el nombre propio y el segundo nombre se confunden (porque son una o dos lineas)
				If NumPasada > 1 Then
					AsignarFechaCad_ePResidenciaCaraA(arrOCRLimp(arrOCRLimp.GetUpperBound(0)))
				Else
					objResultado.Codigo = EResultado.ErrorOCR
				End If
				Return objResultado
			End If

			' The three-line parser's result is returned as it is. That parser always sets Codigo
			' to Correcto, and the name line it stored has been split into surnames and given
			' names by then.
			If arrOCRLimp.Length = 3 Then '3 lineas, normalmente cuando el nombre propio no se ha leido
				objResultado = ObtenerDatos_ePResidenciaA3LineasSinNombrePropio(arrOCRLimp)
				RecomponerNombreAppellidos_CaraA()
				Return objResultado
			End If

			' With more than 4 lines, a short first line that contains a lowercase letter is
			' skipped before the scan. For example, "a12" (3 characters, and different from "A12")
			' moves i to 1, while "ABC" or a six-character line is kept and can become the name
			' line. With exactly 4 lines this skip does not apply.
			If arrOCRLimp.Length > 4 Then
				'Posiblemente comience el DNI desde la linea cero. En este caso, no se limpia y se recorta al final.
				strLinea = Trim(arrOCRLimp(i))
				cad = strLinea.Replace(" ", "")
				If cad.Length <= 5 AndAlso cad.ToUpper <> cad Then i += 1 ' Posible numero de soporte
			End If

			While i <= arrOCRLimp.GetUpperBound(0)
				strLinea = Trim(arrOCRLimp(i))
				cad = strLinea.Replace(" ", "")

				' The first line of 4 or more characters becomes the surname line, and
				' intFinTituloCaraA stops a second one. If this is the last line, the
				' look-ahead below is skipped.
				If intFinTituloCaraA = 0 And strLinea.Length >= 4 Then
					_DNI.NombreApellidoSegundoBis = strLinea.Trim
					intFinTituloCaraA = 1

					' This is a look-ahead when a next line exists. That line is taken as a given
					' name unless it is all uppercase letters and also parses as a
					' sex/country/birth line. Because of OrElse,
					' AsignarSexoNacionalidadFechaNacimieto_CaraA runs only for an all-uppercase
					' next line; when it succeeds, the sex and country it wrote stay and the line
					' is left for the next iteration. Otherwise the next line is tried as an
					' expiry first, and it becomes NombrePropioBis only if that fails.
					If i < arrOCRLimp.GetUpperBound(0) AndAlso (Not ModFuncionesCadenas.EsCadenaConLetrasSoloMayusculas(arrOCRLimp(i + 1)) OrElse Not Me.AsignarSexoNacionalidadFechaNacimieto_CaraA(arrOCRLimp(i + 1))) Then
						If Not Me.AsignarFechaCad_ePResidenciaCaraA(arrOCRLimp(i + 1)) Then
							_DNI.NombrePropioBis = arrOCRLimp(i + 1)
							i = i + 1
							' A second given-name line is appended only if it is letters only,
							' contains a lowercase letter and is not all digits; for example,
							' "Maria" then "Jose" gives "Maria Jose", while "JOSE" is left for the
							' scan. Each line consumed here advances i, so the main loop does not
							' read it again.
							If i < arrOCRLimp.GetUpperBound(0) AndAlso ModFuncionesCadenas.EsCadenaSoloLetras(arrOCRLimp(i + 1)) AndAlso arrOCRLimp.Length >= 4 AndAlso arrOCRLimp(i + 1).ToUpper <> arrOCRLimp(i + 1) AndAlso Not ModFuncionesCadenas.EsCadenaSoloNumeros(arrOCRLimp(i + 1)) Then
								_DNI.NombrePropioBis = _DNI.NombrePropioBis & " " & arrOCRLimp(i + 1)
								i = i + 1
							End If
						End If
					End If

					' Both dates are cleared after the look-ahead, so any date it wrote is
					' discarded and later iterations fill the dates again from their own lines.
					' The sex and country set by the look-ahead are kept. The flag then keeps the
					' name line itself out of the date checks below.
					_DNI.FechaCaducidad = ""
					_DNI.FechaNacimientoCaraA = ""
					bFechaBCodificada = True
				End If

				' A birth line is tried only if it is longer than 6 characters and sits at index 0
				' to 2, or at index 3 when there are more than 4 lines (allowing for a skipped
				' first line), and only while no birth date is stored. A line tried here is not
				' also tried as an expiry in the same iteration, even if parsing failed.
				If Not bFechaBCodificada AndAlso String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) AndAlso strLinea.Length > 6 Then
					If i <= 2 OrElse (i <= 3 AndAlso arrOCRLimp.Length > 4) Then
						AsignarSexoNacionalidadFechaNacimieto_CaraA(strLinea)
						bFechaBCodificada = True
					End If
				End If

				' Any later line longer than 7 characters is tried as the expiry while
				' FechaCaducidad is empty. Once one line yields a date, the remaining lines are no
				' longer tried.
				If Not bFechaBCodificada AndAlso String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso strLinea.Length > 7 Then
					AsignarFechaCad_ePResidenciaCaraA(strLinea)
					bFechaBCodificada = True
				End If

				' The flag applies to one line only, so it is reset before moving on.
				bFechaBCodificada = False
				i = i + 1
			End While

			' This runs only when the loop completes. An exception inside the loop skips the split
			' and can leave NombreApellidoSegundoBis holding the whole raw name line.
			RecomponerNombreAppellidos_CaraA()

		Catch ex As Exception

		End Try

		Return (objResultado)

	End Function

	Public Function ObtenerDatos_ePResidenciaA3LineasSinNombrePropio(ByVal arrOCRLimp() As String) As Resultado

		Dim objResultado As New Resultado
		Dim strLinea As String = ""
		objResultado.Codigo = EResultado.Correcto
		Dim i = 0
		Dim Col As New Collection

		Try
			strLinea = Trim(arrOCRLimp(0))
			_DNI.NombreApellidoSegundoBis = strLinea.Trim
			strLinea = Trim(arrOCRLimp(1))
			Me.AsignarSexoNacionalidadFechaNacimieto_CaraA(strLinea)
			strLinea = Trim(arrOCRLimp(2))
			Me.AsignarFechaCad_ePResidenciaCaraA(strLinea)
		Catch ex As Exception

		End Try

		Return (objResultado)

	End Function

	''' <summary>
	''' Back-face parser. An array of 6 or more lines loses its first line after that line has been
	''' tried as an issue date. A 5-line array, whether given directly or after that trim, goes to
	''' the fixed layout of ObtenerSoloDatos_ePResidenciaB_Correcto_4. Any other count is scanned so
	''' that each line fills at most one field, in this order: issue date and place, birthplace and
	''' country, address, then locality or province. Finally, an unknown province is replaced by the
	''' issue province when that one is a known key.
	''' </summary>
	Public Function ObtenerSoloDatos_ePResidenciaB(ByVal arrOCRLimp() As String) As Resultado

		Dim objResultado As New Resultado
		Dim strLinea As String = ""
		objResultado.Codigo = EResultado.Correcto
		Dim bDatoAsignado As Boolean = False
		Dim bFechaBAsignada As Boolean = False
		Dim bLugarBAsignado As Boolean = False
		Dim bDomicilioBAsignado As Boolean = False
		Dim bLocalidadBAsignado As Boolean = False
		Dim bProviciaBAsignado As Boolean = False

		Dim j = 0
		Dim i = 0
		Dim bDemasCampos As Boolean = False
		Dim col As New Collection
		Dim bDomcAsignado As Boolean = False

		Try

			i = 0
			' GetUpperBound above 4 means at least 6 lines. For example, 6 lines become 5 and take
			' the fixed layout below, while 7 become 6 and are scanned.
			If arrOCRLimp.GetUpperBound(0) > 4 Then
				arrOCRLimp = LimpiarArrayOCR_ePermisoRsidenciaDatosGrande(arrOCRLimp)
			End If

			If arrOCRLimp.GetUpperBound(0) = 4 Then
				Return ObtenerSoloDatos_ePResidenciaB_Correcto_4(arrOCRLimp)
			End If

			' This is a per-line state machine. bDatoAsignado marks that the current line was
			' used, and the other flags record which fields are done so that each is filled only
			' once. Locality is the exception: the second branch below can overwrite it.
			While i <= arrOCRLimp.GetUpperBound(0)
				strLinea = Trim(arrOCRLimp(i))

				' The first line accepted as "date province" supplies FechaExpedicion and
				' _ProvinciaExpedicion. Lines after it are not tried as an issue date.
				If bFechaBAsignada = False AndAlso AsignarFecha_Provincia_Expededicion(strLinea) Then
					bFechaBAsignada = True
					bDatoAsignado = True
				End If

				'Forzar linea de lugar y prov de expedición
				If bDatoAsignado = False And bFechaBAsignada = False And i > 1 Then bFechaBAsignada = True

				'Lugar nacimiento y nacionalidad
				If bDatoAsignado = False And bLugarBAsignado = False Then
					' Asignar_Lugar_CodPaisNac accepts any line of more than 5 characters, so the
					' first such unused line becomes the birthplace plus a three-letter code, as
					' in "LIMA PER".
					bLugarBAsignado = Asignar_Lugar_CodPaisNac(strLinea)
					If bLugarBAsignado = True Then bDatoAsignado = True
				End If

				'Domicilio
				If bDatoAsignado = False And bDomicilioBAsignado = False Then
					' The next unused line becomes the address whatever it contains. Setting
					' bLugarBAsignado here also stops later lines from being read as birthplace,
					' so a line of 5 characters or fewer in the birthplace position ends up as the
					' address.
					AsignarDomicio(strLinea)
					bDomicilioBAsignado = True
					bLugarBAsignado = True
					bDatoAsignado = True
				End If

				'Forzar datos caraB
				If bDatoAsignado = False Then
					' Remaining lines are locality or province. EsLocalidadProvincia returns True
					' when the line has no ending such as "ESP". Such a line is taken as the
					' locality, which accepts anything that is not all digits, and is tried as the
					' province only if that fails. A line with such an ending is tried as the
					' province first and otherwise as the locality, without checking whether a
					' locality is already stored.
					If Not bLocalidadBAsignado AndAlso EsLocalidadProvincia(strLinea) Then
						If AsignarLocalidadePermisoResidencia(strLinea) = True Then
							bLocalidadBAsignado = True
							bDatoAsignado = True
						ElseIf Not bProviciaBAsignado Then
							If AsignarProvinciaePermisoPaisResidencia(strLinea) = True Then
								bProviciaBAsignado = True
								bDatoAsignado = True
							End If
						End If
					Else
						If Not bProviciaBAsignado AndAlso AsignarProvinciaePermisoPaisResidencia(strLinea) = True Then
							bProviciaBAsignado = True
							bDatoAsignado = True
						ElseIf AsignarLocalidadePermisoResidencia(strLinea) = True Then
							bLocalidadBAsignado = True
							bDatoAsignado = True
						End If
					End If
				End If

				bDatoAsignado = False
				i = i + 1
			End While

			'Muchos ePResidencia de Murcia no se extrae bien la provincia del DOMICILIO.
			'La única pista clara es que el domicilio acaba por el nombre de la provincia.
			'Si no, probaremos a utilizar la provincia de expedición.
			If (String.IsNullOrEmpty(_DNI.Provincia) OrElse (Not String.IsNullOrEmpty(_DNI.Provincia) AndAlso Not Diccionarios.Provincias.ExisteClave(_DNI.Provincia))) AndAlso Not String.IsNullOrEmpty(_ProvinciaExpedicion) AndAlso Diccionarios.Provincias.ExisteClave(_ProvinciaExpedicion) Then
				_DNI.Provincia = _ProvinciaExpedicion
				_DNI.ProvinciaConfianza = 72
			End If

		Catch ex As Exception

		End Try

		Return (objResultado)

	End Function

	''' <summary>
	''' Returns the lines from index 1 onward, in order; for example, 6 lines in give 5 lines out.
	''' The array grows one element at a time with ReDim Preserve. It would stay Nothing only for a
	''' one-line input, which its single caller does not pass.
	''' </summary>
	Private Function LimpiarArrayOCR_ePermisoRsidenciaDatosGrande(ByVal arrOrig() As String) As String()

		'Por lo general los DNI se leen masomenos bien, pero los extranjeros MUCHO MUCHO mejor
		Dim arrTrasLimpiar() As String = Nothing
		Dim iNumeroLineas As Integer = 0
		Dim strLinea As String = ""
		Dim iFecha As Integer = 0
		Dim i = 0

		'Si hay alguna fecha (caducidad) solo puede estar en la primera linea
		strLinea = Trim(arrOrig(iFecha))
		' This call matters only for its side effects: it stores FechaExpedicion and
		' _ProvinciaExpedicion when the first line looks like "date province". iFecha is 0 on both
		' outcomes, so the first line is left out whether or not it was accepted.
		If AsignarFecha_Provincia_Expededicion(strLinea) = False Then
			iFecha = 0
		End If

		For i = 0 To arrOrig.GetUpperBound(0)
			strLinea = arrOrig(i)
			'Esta la fecha de expedición y lugar la dejamos para el último momento y la primera linea la dejamos seguro.
			If i <> iFecha Then
				ReDim Preserve arrTrasLimpiar(iNumeroLineas)
				arrTrasLimpiar(iNumeroLineas) = strLinea
				iNumeroLineas = iNumeroLineas + 1
			End If
		Next

		Return arrTrasLimpiar

	End Function

	''' <summary>
	''' Splits the raw name line in NombreApellidoSegundoBis, together with any given name already
	''' in NombrePropioBis, into first surname, second surname and given names, mainly by letter
	''' case. All-uppercase words are surnames, and the first word that is not all uppercase starts
	''' the given names. The results overwrite NombreApellidoPrimeroBis, NombreApellidoSegundoBis
	''' and NombrePropioBis and are uppercased at the end, so the case information is lost once this
	''' has run.
	''' </summary>
	Private Sub RecomponerNombreAppellidos_CaraA()

		Dim Arr() As String
		Dim bPrimeroEsNombre As Boolean = False
		Dim NombreApellidoPrimero = ""
		Dim NombreAPPSegundo = ""
		Dim bContieneIniciales As Boolean = False

		If String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) = False Then

			' Lines read with a space after each letter are joined first, because the split below
			' works on words. Such a line is detected by a space at index 1 or by the helper.
			If _DNI.NombreApellidoSegundoBis.Substring(1, 1) = " " OrElse ModFuncionesCadenas.EsLeidoConEspaciosIntercalados(_DNI.NombreApellidoSegundoBis) Then
				_DNI.NombreApellidoSegundoBis = ModFuncionesCadenas.ArreglarEspaciosIntercalados(_DNI.NombreApellidoSegundoBis)
			End If

			' This tidies suffixes. Traced: "SMITH J r" becomes "SMITH Jr", the next line makes it
			' "SMITH  Jr" (the double space is ignored by the split), and a trailing " 1" becomes
			' the numeral, so "LOUIS 1" becomes "LOUIS I".
			If _DNI.NombreApellidoSegundoBis.EndsWith(" J r") Then _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Substring(0, _DNI.NombreApellidoSegundoBis.Length - 3) & "Jr"
			If _DNI.NombreApellidoSegundoBis.EndsWith("Jr") Then _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Substring(0, _DNI.NombreApellidoSegundoBis.Length - 2) & " Jr"
			If _DNI.NombreApellidoSegundoBis.EndsWith(" 1") Then _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Substring(0, _DNI.NombreApellidoSegundoBis.Length - 1) & "I"

			' At most six words are kept apart; when there are more, the sixth piece holds the
			' rest of the line.
			Arr = _DNI.NombreApellidoSegundoBis.Split(" ", 6, StringSplitOptions.RemoveEmptyEntries)
			Dim i = 0
			Dim iNumPalabFin As Integer = 0
			'En el nombre y apellido del segundo DNI, el último suele ser una suciedad
			If IsNumeric(Arr(Arr.GetUpperBound(0))) OrElse EsSuciedadFinalApellidoNombreCaraA(Arr(Arr.GetUpperBound(0))) Then
				iNumPalabFin = 1
				If Arr.GetUpperBound(0) > 1 Then
					If IsNumeric(Arr(Arr.GetUpperBound(0) - 1)) OrElse EsSuciedadFinalApellidoNombreCaraA(Arr(Arr.GetUpperBound(0) - 1)) Then iNumPalabFin = 2
				End If
			End If

			' This branch covers two words at most when a given name was already read. Word 0 is
			' the first surname. A second word other than "W" is a given-name part only if it is
			' all lowercase letters; otherwise it is the second surname. For example, "GARCIA
			' Lopez" with NombrePropioBis "Maria" puts "Lopez" in the second surname.
			If Arr.Length <= 2 AndAlso Not String.IsNullOrEmpty(_DNI.NombrePropioBis) Then
				_DNI.NombreApellidoPrimeroBis = Arr(0)
				If Arr.Length = 2 AndAlso (Arr(1).Length > 1 OrElse Arr(1) <> "W") Then
					If ModFuncionesCadenas.EsCadenaConLetrasSoloMinusculas(Arr(1)) Then
						NombreApellidoPrimero = Arr(1)
					Else
						NombreAPPSegundo = Arr(1)
					End If
				End If

			ElseIf Arr.Length = 2 AndAlso String.IsNullOrEmpty(_DNI.NombrePropioBis) Then
				_DNI.NombreApellidoPrimeroBis = Arr(0)
				If Arr(1).Length > 1 OrElse Arr(1) <> "W" Then
					If ModFuncionesCadenas.EsCadenaConLetrasSoloMayusculas(Arr(1)) Then
						NombreAPPSegundo = Arr(1)
					Else
						NombreApellidoPrimero = Arr(1)
					End If
				End If

			Else
				' This is the general case. Word 0 always starts the surname part, and further
				' words stay there while they are all uppercase, or while the first surname is all
				' lowercase and no second surname exists yet. The first word that fails this test
				' switches to given names for good, so every later word joins them whatever its
				' case. For example, "GARCIA LOPEZ Maria Jose" gives GARCIA, LOPEZ and "Maria
				' Jose".
				For i = 0 To Arr.GetUpperBound(0) - iNumPalabFin
					If bPrimeroEsNombre = False Then
						If ModFuncionesCadenas.EsCadenaConLetrasSoloMayusculas(Arr(i)) OrElse i = 0 OrElse (ModFuncionesCadenas.EsCadenaConLetrasSoloMinusculas(_DNI.NombreApellidoPrimeroBis) AndAlso NombreAPPSegundo = "") Then
							If String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) Then
								_DNI.NombreApellidoPrimeroBis = Arr(i)
							Else
								NombreAPPSegundo = (NombreAPPSegundo & " " & Arr(i)).Trim
							End If

						Else
							bPrimeroEsNombre = True
							' A one-letter word marks initials, which later causes the given names
							' to be joined without spaces.
							If Arr(i).Trim.Length = 1 Then bContieneIniciales = True
							NombreApellidoPrimero = (NombreApellidoPrimero & " " & Arr(i)).Trim
						End If
					ElseIf bPrimeroEsNombre Then
						If Arr(i).Trim.Length = 1 Then bContieneIniciales = True
						NombreApellidoPrimero = (NombreApellidoPrimero & " " & Arr(i)).Trim
					End If
				Next
			End If

			If String.IsNullOrEmpty(NombreApellidoPrimero) = False Then
				' For example, given names "Li A" become "LiA". Every space is removed, not only
				' the ones around the initial.
				If bContieneIniciales Then NombreApellidoPrimero = NombreApellidoPrimero.Replace(" ", "")
			End If

			'El nombre compuesto acaba por el nombre Propio, lo repetimos.
			If String.IsNullOrEmpty(_DNI.NombrePropioBis) = False Then
				' A stored given name that ends in a lone character after spaces loses its last
				' two characters; for example, "Ana  x" becomes "Ana". One ending in two digits
				' goes through the parents-number cleaner. The given name read on its own line is
				' then placed after the given-name words taken from the name line.
				If Right(_DNI.NombrePropioBis, 3).Replace("  ", "").Length = 1 Then
					_DNI.NombrePropioBis = _DNI.NombrePropioBis.Substring(0, _DNI.NombrePropioBis.Length - 2).Trim
				ElseIf ModFuncionesCadenas.EsCadenaSoloNumeros(Right(_DNI.NombrePropioBis, 2)) Then
					_DNI.NombrePropioBis = ModFuncionesCadenas.LimpiarNumeroFinalPadres_DniB(_DNI.NombrePropioBis)
				End If
				NombreApellidoPrimero = (NombreApellidoPrimero & " " & _DNI.NombrePropioBis).Trim
			End If

		End If

		' The l-to-i fixes are case-sensitive, so they run on the composed given name before the
		' uppercasing below. If no given name was composed, NombrePropioBis keeps its stored value
		' and is only uppercased.
		If String.IsNullOrEmpty(NombreApellidoPrimero) = False Then _DNI.NombrePropioBis = Arreglar_l_por_i(NombreApellidoPrimero)

		' This field is always overwritten, even when the name line was empty, so after this call
		' it holds only the second surname or "".
		_DNI.NombreApellidoSegundoBis = NombreAPPSegundo

		If String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) = False Then _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.ToUpper
		If String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) = False Then _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.ToUpper
		If String.IsNullOrEmpty(_DNI.NombrePropioBis) = False Then _DNI.NombrePropioBis = _DNI.NombrePropioBis.ToUpper

	End Sub

	''' <summary>
	''' Makes case-sensitive repairs to given names where OCR read "i" as "l" or "1"; for example,
	''' "Danlel" becomes "Daniel" and "Xlao" becomes "Xiao". Checks guarded by EndsWith or Contains
	''' still replace every occurrence in the string, and "wel" becomes "Wei" with a capital letter.
	''' Every pattern except "X1" contains a lowercase letter, so this has to run before any
	''' uppercasing.
	''' </summary>
	Private Function Arreglar_l_por_i(ByVal snom As String) As String

		snom = snom.Replace("X1", "Xi")
		snom = snom.Replace("Xl", "Xi")
		snom = snom.Replace("x1", "Xi")
		If snom.EndsWith("bln") Then snom = snom.Replace("bln", "bin")
		If snom.EndsWith("hdl") Then snom = snom.Replace("hdl", "hdi")
		snom = snom.Replace("rld", "rid")
		snom = snom.Replace("nLel", "niel")
		snom = snom.Replace("nlel", "niel")
		snom = snom.Replace("ellp", "elip")
		snom = snom.Replace("ellp", "elip")
		snom = snom.Replace("Tln", "Tin")
		snom = snom.Replace("tln", "tin")
		snom = snom.Replace("Lld", "Lid")
		If snom.EndsWith("wel") Then snom = snom.Replace("wel", "Wei")
		If snom.Contains("Hul ") Then snom = snom.Replace("Hul ", "Hui ")
		If snom.Contains("hla") Then snom = snom.Replace("hla", "hia")
		If snom.Contains("Rlc") Then snom = snom.Replace("Rlc", "Ric")
		If snom.Contains("l1nyao") Then snom = snom.Replace("l1nyao", "Linyao")
		If snom.Contains("Chaol") Then snom = snom.Replace("Chaol", "Chaoi")

		Return (snom)

	End Function

	''' <summary>
	''' Case-sensitive test applied to the last one or two words of the name line. A one-character
	''' word returns True at once, and the other patterns only set the flag, so they combine as OR.
	''' For example, "x52" and "V" are noise, while "FF" is not, because "ff" is matched only in
	''' lowercase.
	''' </summary>
	Private Function EsSuciedadFinalApellidoNombreCaraA(ByVal strLinea As String) As Boolean

		Dim bEsSuciedad = False

		If strLinea.Contains("59") Then bEsSuciedad = True

		'Una linea con solo un caracter
		If strLinea.Length = 1 Then Return True
		If strLinea = "Qjj" Then bEsSuciedad = True

		If strLinea.EndsWith("iii") OrElse strLinea.EndsWith("ff") OrElse strLinea.EndsWith("V") OrElse strLinea.EndsWith("52") OrElse strLinea.EndsWith("kmmm") Then bEsSuciedad = True

		Return (bEsSuciedad)

	End Function

	''' <summary>
	''' Reads the fixed five-line back face, in this order: an optional issue-date line (or a short
	''' leftover line followed by the issue-date line), the birthplace line (one line may be
	''' skipped), the address, the locality and the province. Each optional line shifts the later
	''' positions. When the index passes the last line, the exception is reported as
	''' EResultado.General with its message, unlike the other parsers here.
	''' </summary>
	Public Function ObtenerSoloDatos_ePResidenciaB_Correcto_4(ByVal arrOCRLimp() As String) As Resultado

		Dim objResultado As New Resultado
		Dim strLinea As String = ""
		objResultado.Codigo = EResultado.Correcto

		Dim j = 0
		Dim i = 0
		Dim col As New Collection

		Try

			i = 0
			strLinea = Trim(arrOCRLimp(0))
			If AsignarFecha_Provincia_Expededicion(strLinea) Then
				i = 1
			ElseIf ModFuncionesCadenas.ArreglarDoblesEspacios(strLinea).Replace(" ", "").Trim.Length < 7 Then
				'Ya tenemos la provincia leida con al crear el carnet, normalmente se lee a continuación.
				i = 1
				If AsignarFecha_Provincia_Expededicion(Trim(arrOCRLimp(i))) Then
					i = 2
				Else
					i = 1
				End If
			Else
				i = 0
			End If

			strLinea = Trim(arrOCRLimp(i))
			' A birthplace line needs more than 5 characters. If the line at i fails, it is
			' skipped and the next one is tried, so this step uses one or two lines.
			If Asignar_Lugar_CodPaisNac(strLinea) = True Then
				i += 1
			Else
				i += 1
				If Asignar_Lugar_CodPaisNac(Trim(arrOCRLimp(i))) = True Then i += 1
			End If

			strLinea = Trim(arrOCRLimp(i))
			' The line after the birthplace is taken as the address without any test.
			AsignarDomicio(strLinea)
			i += 1

			'Ver si ha leido la localidad y provincia en una sola linea
			strLinea = Trim(arrOCRLimp(i))
			' EsLocalidadProvincia returns False for a line with an ending such as "ESP", and that
			' line is still stored as the locality. A line without such an ending that is also the
			' last line is treated as the province instead: i steps back, and the increment below
			' returns it to the same index.
			If EsLocalidadProvincia(strLinea) = False Then
				'Posible localidad, comprobamos
				AsignarLocalidadePermisoResidencia(strLinea)
			Else
				If i = arrOCRLimp.GetUpperBound(0) Then
					i -= 1  'Esta solo la provincia? nos la saltamos.
				Else
					AsignarLocalidadePermisoResidencia(strLinea)
				End If
			End If
			i += 1

			' This is reached only when a line remains after the locality. With an issue line and
			' a good birthplace line, that remaining line is index 4.
			If i <= arrOCRLimp.GetUpperBound(0) Then
				strLinea = Trim(arrOCRLimp(i))
				AsignarProvinciaePermisoPaisResidencia(strLinea)
			End If

		Catch ex As Exception
			objResultado.Codigo = EResultado.General
			objResultado.Texto = ex.Message

		End Try

		Return (objResultado)

	End Function

	''' <summary>
	''' Splits a back-face line of the form "date province" into FechaExpedicion and
	''' _ProvinciaExpedicion, and returns True only when both were stored. The cut is the space
	''' where the walk over spaces first reaches index 8 or beyond. For example, a line reaching the
	''' loop as "0102 2019 MADRID" stops at index 9, giving "0102 2019" as the date and "MADRID" as
	''' the province. Date parts of 7 to 12 characters are accepted, and spaces inside them are
	''' dropped, giving "01022019".
	''' </summary>
	Private Function AsignarFecha_Provincia_Expededicion(ByVal strcad As String) As Boolean

		Dim bDatoAsignado As Boolean = False
		Dim strFechaCorta As String = ""
		strcad = strcad.Trim
		Dim posStop As Integer = 0
		Dim posStopOrig As Integer = 0
		Dim intNumEspacios As Integer = 0

		strcad = ModFuncionesCadenas.ArreglarInicioFechaExpedicionePermisoResidencia(strcad)

		If strcad.Length > 8 Then

			' intNumEspacios counts loop passes, including the last one, which lands at or past
			' index 8 or finds no space. For example, "01022020 MADRID" takes one pass and stops
			' at 8.
			While posStop < 8 And posStop <> -1
				posStop = strcad.IndexOf(" ", posStop + 1)
				intNumEspacios += 1
			End While

			'Asumimos que no se puede meter 2020 dd-mm-aa. O mm-dd-aa
			If intNumEspacios >= 4 Then

				'se lee 202020-09-222 PANAMA
				'Todos estos "textos" son iguales.
				posStop = 0 : intNumEspacios = 0
				' Four or more passes means at least three spaces before index 8. The line is then
				' collapsed and the spaces are counted again from the start.
				strcad = ModFuncionesCadenas.ArreglarDoblesEspacios(strcad)
				While posStop < 8 And posStop <> -1
					posStop = strcad.IndexOf(" ", posStop + 1)
					intNumEspacios += 1
				End While

				' Exactly two passes ending at index 11 means a three-character prefix before an
				' eight-character date. For example, "AB 01022020 MADRID" becomes "01022020
				' MADRID", with the cut at 8.
				If intNumEspacios = 2 AndAlso posStop = 11 Then
					strcad = strcad.Substring(3, strcad.Length - 3)
					posStop = 8
				End If

				'ENE.2020 01. 02. 2020PRMONGOLIA
			End If

			'Si estos datos venián mal muchas veces la localidad y el provincia
			'vendrán unidos en la primera linea del permiso de residnecia. Si es
			'el caso no procesamos mas datos de esta linea.
			If posStop = -1 Then posStop = strcad.IndexOf(" ", 1)
			' Without any space after index 0 there is nothing to split, so the line is rejected
			' and neither field changes.
			If posStop = -1 Then
				Return False
			End If

			'en eDNI y líneas anteriores la fecha de caducidad viene al inicio
			If posStop = 8 Or posStop = 10 Then
				Dim strret As String = ""
				Dim posStopDos As Integer = strcad.IndexOf(" ", posStop + 1)

				If posStopDos - posStop = 5 AndAlso posStopDos < strcad.Length Then
					Dim tempPROBABLEANO As String = strcad.Substring(posStop + 1, posStopDos - posStop - 1)
					If ModFuncionesCadenas.EsCadenaSoloNumeros(tempPROBABLEANO) AndAlso Val(tempPROBABLEANO) >= 2019 Then
						'Hay probabilidad de que en vez de 21022019 se lea 2102 2019 TEXTO TEXTO....
						posStop = strcad.IndexOf(" ", 1)
						strFechaCorta = strcad.Substring(posStop + 1, posStopDos - posStop).Trim
					Else
						strFechaCorta = strcad.Substring(0, posStop) 'buscar la fecha
					End If
				Else
					strFechaCorta = strcad.Substring(0, posStop) 'buscar la fecha
				End If

			Else
				strFechaCorta = strcad.Substring(0, posStop) 'buscar la fecha
			End If

			' Date parts shorter than 7 or longer than 12 characters reject the line. Nothing has
			' been stored at this point.
			If strFechaCorta.Length < 7 OrElse strFechaCorta.Length > 12 Then Return (bDatoAsignado)

			'La provincia (lleva un espacio)
			_ProvinciaExpedicion = strcad.Substring(posStop + 1, Len(strcad) - posStop - 1).Trim

			'Overflow de la fecha
			If strFechaCorta.Replace(" ", "").Length > 8 Then
				'Es posible una linea que sea "202020-09-222 PANAMA"
				Dim listtemp() As String = Split(strFechaCorta, " ")
				' The date part has more than 8 non-space characters, so the first token of
				' exactly 8 characters is taken; for example, "1 01022020" gives "01022020". If no
				' token has 8 characters, all spaces are removed and the longer string is kept.
				For Each item As String In listtemp
					If item.Length = 8 Then
						strFechaCorta = item
						Exit For
					End If
				Next
				If strFechaCorta.Length <> 8 Then strFechaCorta = strFechaCorta.Replace(" ", "")
			Else
				strFechaCorta = strFechaCorta.Replace(" ", "")
			End If

			' ArreglarPosibleNumero is applied last, after the spacing and length choices, and to
			' the date text only.
			_DNI.FechaExpedicion = ModFuncionesCadenas.ArreglarPosibleNumero(strFechaCorta)
			bDatoAsignado = True
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Reads "birthplace country" lines. The last three non-space characters become
	''' ProvinciaNacimiento, flagged as a country, and the text before them becomes LugarNacimiento.
	''' Any cleaned line of more than 5 characters is accepted, so the return value only means the
	''' line was long enough. For example, "LIMA PER" gives "PER" and "LIMA " before the letter and
	''' accent fixes.
	''' </summary>
	Private Function Asignar_Lugar_CodPaisNac(ByVal strcad As String) As Boolean

		Dim bDatoAsignado As Boolean = False
		strcad = strcad.Trim
		strcad = ModFuncionesCadenas.ArreglarInicioNumeroLocyProvincia(strcad)
		Dim strTempSinEspacios = strcad.Replace(" ", "")

		If strcad.Length > 5 Then
			_DNI.ProvinciaNacimiento = Right(strTempSinEspacios, 3)
			_DNI.ProvinciaNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.ProvinciaNacimiento))
			_DNI.ProvinciaNacimientoEsUnPais = True

			'Es posible que en vez de un espacio, se lea un caracter
			If Right(strTempSinEspacios, 3) <> Right(strcad, 3) Then
				Dim i = strcad.Length - 1
				Dim intnumPuntos = 0
				While intnumPuntos < 3 And i >= 0
					If CStr(CChar(strcad.Substring(i, 1))) <> " " Then intnumPuntos += 1
					i -= 1
				End While

				If i < 0 Then
					_DNI.LugarNacimiento = strcad.Substring(0, strcad.Length - 3)
				Else
					_DNI.LugarNacimiento = strcad.Substring(0, i)
				End If
			Else
				_DNI.LugarNacimiento = strcad.Substring(0, strcad.Length - 3)
			End If

			_DNI.LugarNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.LugarNacimiento))
			bDatoAsignado = True
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Reads a "province country" line such as "MADRID ESP" or "MADRIDESP". It cuts off the
	''' three-character code and looks up the rest with AsignarProvinciaePermisoResidencia.
	''' Digit-only lines, lines containing both "&lt;" and "/", and lines under 4 characters are
	''' rejected at once. The result is True when a province was found or when EsLocalidadProvincia
	''' returns False for the line. A missing or unknown province is then replaced by
	''' _ProvinciaExpedicion, whether or not that one is a dictionary key.
	''' </summary>
	Private Function AsignarProvinciaePermisoPaisResidencia(ByVal strcad As String) As Boolean

		Dim bDatoAsignado As Boolean = False

		If ModFuncionesCadenas.EsCadenaSoloNumeros(strcad) OrElse (strcad.Contains("<") AndAlso strcad.Contains("/")) Then
			Return (False)
		ElseIf strcad.Length < 4 Then
			Return (False)
		End If

		Dim strPais As String = ""
		Dim i = strcad.LastIndexOf(" ")
		Dim numBlancos = 0

		'"BARI Kazajistán" o '"LUBLIN POLAND"'
		'Si no hay blancos, se extrae del final 3 caracteres, y serán los del paíz. A no ser que se haya leidos pegador.
		If i >= 0 Then
			' A last space four characters from the end isolates a three-character code; for
			' example, "MADRID ESP" cuts at 6 and passes "MADRID". Otherwise the cut falls on the
			' third non-space character from the end.
			If strcad.Length - i = 4 Then
				strPais = strcad.Substring(0, i).Trim

			Else
				numBlancos = 0
				For i = strcad.Length - 1 To 0 Step -1
					If CStr(CChar(strcad.Substring(i, 1))) <> " " Then numBlancos += 1
					If numBlancos = 3 Then Exit For
				Next
				If i < 0 Then i = 0
				strPais = strcad.Substring(0, i)
			End If

			AsignarProvinciaePermisoResidencia(strPais)

		Else 'no hay blancos
			' With no space, the last three characters are taken as the code; for example,
			' "MADRIDESP" passes "MADRID".
			strPais = (strcad.Substring(0, (strcad.Length - 3)))
			AsignarProvinciaePermisoResidencia(strPais)
		End If

		' This test comes before the fallback, so a province borrowed from the issue line does not
		' count as found.
		If String.IsNullOrEmpty(_DNI.Provincia) = False Then bDatoAsignado = True

		'Nos cargamos la posible provincia, y vamos a usar la provincia donde se expidió el documento.
		If String.IsNullOrEmpty(_DNI.Provincia) OrElse (Not String.IsNullOrEmpty(_DNI.Provincia) AndAlso Not Diccionarios.Provincias.ExisteClave(_DNI.Provincia)) Then
			If Not String.IsNullOrEmpty(_ProvinciaExpedicion) Then _DNI.Provincia = _ProvinciaExpedicion
		End If

		If EsLocalidadProvincia(strcad) = False Then bDatoAsignado = True

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Looks a province text up in Diccionarios.Provincias, trying the exact key and then its
	''' correction for each of several candidate cuts. The first hit is stored and True is returned.
	''' Provincia is cleared first, so it stays empty when nothing matches. With a space, the
	''' candidates are the text with all spaces removed, then the text before the last space
	''' (trimmed further when its last word holds non-letters); with no space, the candidate is the
	''' text after letter fixes.
	''' </summary>
	Private Function AsignarProvinciaePermisoResidencia(ByVal STRCAD As String) As Boolean

		Dim bDatoAsignado As Boolean = False
		Dim strProvinciaLeida As String = ""
		STRCAD = STRCAD.Replace("<", "")
		Dim indexEspacio As Integer
		indexEspacio = STRCAD.LastIndexOf(" ")
		_DNI.Provincia = ""

		If indexEspacio >= 0 Then
			'Puede ser BARCELONA ESPAÑA (buscar espacio). No puede ser BARCELONA , o PARIS FRANCIA
			strProvinciaLeida = STRCAD.Replace(" ", "")

			If Diccionarios.Provincias.ExisteClave(strProvinciaLeida) Then
				_DNI.Provincia = strProvinciaLeida
				Return True
			Else
				Dim corregido As String = Diccionarios.Provincias.ObtenerCorreccion(strProvinciaLeida)

				If Not String.IsNullOrEmpty(corregido) Then
					_DNI.Provincia = corregido
					Return True
				End If

			End If

			strProvinciaLeida = STRCAD.Substring(0, indexEspacio).Trim
			indexEspacio = strProvinciaLeida.LastIndexOf(" ")
			' An inner space at index 1 keeps a two-word name together. A text beginning "A CORUÑ"
			' is stored as "A CORUÑA" directly, and any other one-letter prefix goes straight to
			' the lookup.
			If indexEspacio = 1 Then
				'no se per a que compare un A CORUÑA LLEIDA
				If strProvinciaLeida.StartsWith("A CORUÑ") Then
					_DNI.Provincia = "A CORUÑA"
					Return True
				Else
					GoTo LARGO
				End If
			ElseIf indexEspacio >= 4 Then 'puede pasar que LERIDA ESPAÑA... o "BARI ITALIA" no se lea bien el primer espacio 
				' For example, "LERIDA E5 X" gives the candidate "LERIDA E5", whose last inner
				' space is at 6 and whose last word is not letters only, so the candidate becomes
				' "LERIDA". This applies only if "LERIDAE5X" matched nothing first.
				If ModFuncionesCadenas.EsCadenaSoloLetras(strProvinciaLeida.Substring(indexEspacio, strProvinciaLeida.Length - indexEspacio)) = False Then
					strProvinciaLeida = STRCAD.Substring(0, indexEspacio + 1).Trim
				End If
			End If

LARGO:
			If Diccionarios.Provincias.ExisteClave(strProvinciaLeida) Then
				_DNI.Provincia = strProvinciaLeida
				Return True
			End If

			Dim correctoLargo As String = Diccionarios.Provincias.ObtenerCorreccion(strProvinciaLeida)
			If Not String.IsNullOrEmpty(correctoLargo) Then
				_DNI.Provincia = correctoLargo
				Return True
			End If

		Else
			' Single-word text goes through the letter fixes before the lookup.
			strProvinciaLeida = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Trim)

			If Diccionarios.Provincias.ExisteClave(strProvinciaLeida) Then
				_DNI.Provincia = strProvinciaLeida
				Return True
			End If

			Dim correctoCorto As String = Diccionarios.Provincias.ObtenerCorreccion(strProvinciaLeida)
			If Not String.IsNullOrEmpty(correctoCorto) Then
				_DNI.Provincia = correctoCorto
				Return True
			End If

		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Stores the corrected line as Localidad unless the line is all digits. Every other line is
	''' accepted, so in the back-face scan the locality comes from the first eligible line reaching
	''' this point.
	''' </summary>
	Private Function AsignarLocalidadePermisoResidencia(ByVal strcad As String) As Boolean

		Dim bDatoAsignado As Boolean = False

		'Puede ser numero de viño del permiso de residencia
		If ModFuncionesCadenas.EsCadenaSoloNumeros(strcad) Then Return (bDatoAsignado)

		_DNI.Localidad = CorregirCadenasLocalidad(strcad)
		bDatoAsignado = True

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Cleans a locality read. The start-of-name and letter fixes run first, so the prefix tests
	''' below see their output rather than the raw line. Then a leading "I IA ", "I " or "IA" plus
	''' carriage return is removed, accents and syllables are fixed, letter-spaced text is rejoined,
	''' and a trailing " UV" or " V" is cut; for example, "GETAFE V" becomes "GETAFE".
	''' </summary>
	Private Function CorregirCadenasLocalidad(ByVal strcad As String) As String

		'Corregir el I GETAFE
		Dim strCadCorr As String = strcad

		'la elimino cuando lee espacios intercalados
		strCadCorr = ModFuncionesCadenas.ArreglarPosibleLetras(ModFuncionesCadenas.ArreglarInicioNombres(strcad))

		If strCadCorr.StartsWith("I IA ") Then
			strCadCorr = strCadCorr.Substring(5, strCadCorr.Length - 5).Trim
		ElseIf strCadCorr.StartsWith("I ") Then
			strCadCorr = strCadCorr.Substring(2, strCadCorr.Length - 2)
		ElseIf strCadCorr.StartsWith("IA" & vbCr) Then
			strCadCorr = strCadCorr.Substring(3, strCadCorr.Length - 3).Trim
		End If

		strCadCorr = ModFuncionesCadenas.QuitarAcentosLeidosOCR(strCadCorr)
		strCadCorr = ModFuncionesCadenas.ArreglarSilabas(strCadCorr)

		If ModFuncionesCadenas.EsDomiclioPadresLeidoConEspacios(strCadCorr) Then strCadCorr = ModFuncionesCadenas.ArreglarEspaciosIntercalados(strCadCorr)

		'cuando la localidad viene mal
		If strCadCorr.EndsWith(" UV") Then strCadCorr = strCadCorr.Substring(0, strCadCorr.Length - 3).Trim
		If strCadCorr.EndsWith(" V") Then strCadCorr = strCadCorr.Substring(0, strCadCorr.Length - 2).Trim

		Return (strCadCorr)

	End Function

	''' <summary>
	''' Returns False when the line, with all spaces removed, contains "E5P" or "1SP", or ends with
	''' "ESP", "FSR" or "PSP". For example, "MADRID ESP" gives False and "GETAFE" gives True. The
	''' back-face callers treat True as a plain locality line.
	''' </summary>
	Private Function EsLocalidadProvincia(ByVal strLinea As String) As Boolean

		Dim Positivo As Boolean = True
		strLinea = ModFuncionesCadenas.ArreglarDoblesEspacios(strLinea.Replace(" ", "").Trim)

		If strLinea.Contains("E5P") OrElse strLinea.Contains("1SP") Then Positivo = False
		If strLinea.EndsWith("ESP") OrElse strLinea.EndsWith("FSR") OrElse strLinea.EndsWith("PSP") Then Positivo = False
		Return (Positivo)

	End Function

	''' <summary>
	''' Reads the front-face sex/country/birth line after collapsing double spaces and splits it
	''' into at most three pieces. A one-character first piece is the sex; otherwise the first piece
	''' is the country code and the later pieces are joined as date text. With three pieces the
	''' result follows the date parse; with two it is True even if no date was found; with one,
	''' nothing new is stored and it returns False. Sex values "Y", "P", "5" and "i" are then mapped
	''' to "F", including a value stored by an earlier call.
	''' </summary>
	Private Function AsignarSexoNacionalidadFechaNacimieto_CaraA(ByVal strcad As String) As Boolean

		Dim bDatoAsignado As Boolean = False
		Dim strTempFechaNac As String = ""
		Dim strTempAux As String = ""

		strcad = strcad.Trim
		strcad = ModFuncionesCadenas.ArreglarDoblesEspacios(strcad)
		Dim res() As String = strcad.Split("  ", 3, StringSplitOptions.RemoveEmptyEntries)
		If res.Length = 3 Then

			If res(0).Trim.Length = 1 Then
				'"M (SEXO)  SPANDAU-BERLI GERMANY" - Dos nombres juntos.
				_DNI.SexoCaraB = res(0).Trim
				_DNI.CodigoPaisCaraA = res(1).Trim
				strTempFechaNac = res(2).Trim
			Else
				'"MONGOLIA (PAIS) SPANDAU-BERLI" 
				_DNI.CodigoPaisCaraA = res(0).Trim
				strTempFechaNac = res(1).Trim & res(2).Trim
			End If

			bDatoAsignado = AsignarFechaNac_eDniCaraA(strTempFechaNac)

		ElseIf res.Length = 2 Then

			If res(0).Trim.Length = 1 Then
				_DNI.SexoCaraB = res(0).Trim
			Else
				_DNI.CodigoPaisCaraA = res(0).Trim
			End If

			strTempFechaNac = res(1).Trim
			AsignarFechaNac_eDniCaraA(strTempFechaNac)
			bDatoAsignado = True
		Else
			bDatoAsignado = False
		End If

		If String.IsNullOrEmpty(_DNI.SexoCaraB) = False Then
			_DNI.SexoCaraB = _DNI.SexoCaraB.Replace("Y", "F").Replace("P", "F").Replace("5", "F").Replace("i", "F")
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Stores a birth date only when ModExpresionesRegulares finds one, so a failed parse keeps the
	''' previous FechaNacimientoCaraA.
	''' </summary>
	Private Function AsignarFechaNac_eDniCaraA(ByVal strcad As String) As Boolean

		Dim bDatoAsignado As Boolean = False
		Dim strFecha As String = ""

		strFecha = ModExpresionesRegulares.ObtenerFechas_eDniCarA(strcad)

		If strFecha <> "" Then
			_DNI.FechaNacimientoCaraA = strFecha
			bDatoAsignado = True
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Reads the single expiry date from one line. Spaces are removed, lines under 8 characters are
	''' rejected and longer ones are cut to their last 8; for example, "X 0102 2030" becomes
	''' "01022030". If the found date does not have "20" at index 4 and 5 and contains no "99", "20"
	''' is put there and FechaCaducidadConfianza becomes 80; for example, a returned "01021930"
	''' becomes "01022030". Without a match, FechaCaducidad keeps its value.
	''' </summary>
	Private Function AsignarFechaCad_ePResidenciaCaraA(ByVal strcad As String) As Boolean
		'Solo un sola fecha de caducidad

		Dim bDatoAsignado As Boolean = False
		Dim strFechaTemp As String = ""

		strcad = ModFuncionesCadenas.ArreglarDoblesEspacios(strcad)
		strcad = strcad.Replace(" ", "")

		If strcad.Length < 8 Then
			Return (False)
		ElseIf strcad.Length > 8 Then
			strcad = Right(strcad, 8)
		End If

		strFechaTemp = ModExpresionesRegulares.ObtenerFechas_eDniCarA(strcad)

		If strFechaTemp <> "" Then
			_DNI.FechaCaducidad = strFechaTemp

			If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso _DNI.FechaCaducidad.Substring(4, 2) <> "20" AndAlso Not _DNI.FechaCaducidad.Contains("99") Then
				_DNI.FechaCaducidad = _DNI.FechaCaducidad.Substring(0, 4) & "20" & Right(_DNI.FechaCaducidad, 2)
				_DNI.FechaCaducidadConfianza = 80
			End If

			bDatoAsignado = True
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Cleans a parents line; lines of 3 characters or fewer are ignored. After the title is
	''' removed, " I ", " 1 " and " ¡" become the " / " separator, so "JUAN I MARIA" gives "JUAN /
	''' MARIA" before the accent and syllable fixes. It returns False in every case, so only
	''' NombrePadres shows the outcome.
	''' </summary>
	Private Function AsignarPadres_eDniB(ByVal STRCAD As String) As Boolean
		Dim bDatoAsignado As Boolean = False
		Dim strNombres As String = ""

		If STRCAD.Length <= 3 Then Return (bDatoAsignado)

		STRCAD = ModFuncionesCadenas.LimpiarTituloPadresSexoDniB(STRCAD)
		'quitar IVI en padres

		strNombres = STRCAD
		strNombres = strNombres.Replace(" I ", " / ")
		strNombres = strNombres.Replace(" 1 ", " / ")
		strNombres = strNombres.Replace(" ¡", " / ")

		_DNI.NombrePadres = ModFuncionesCadenas.QuitarAcentosLeidosOCR(strNombres)
		_DNI.NombrePadres = ModFuncionesCadenas.ArreglarSilabas(_DNI.NombrePadres)
		Return (bDatoAsignado)
	End Function

	''' <summary>
	''' Takes a province from a "province country" line by dropping the last word; if the remaining
	''' last word holds non-letters, it is dropped too. For example, "MADRID ESP" gives "MADRID".
	''' Provincia is always stored after the start fix, and the return is True only when the result
	''' is letters only.
	''' </summary>
	Private Function AsignarProvinciaDniB(ByVal STRCAD As String) As Boolean
		Dim bDatoAsignado As Boolean = False
		Dim strProvincia As String = ""
		Dim i = STRCAD.LastIndexOf(" ")

		If i >= 0 Then
			strProvincia = STRCAD.Substring(0, i).Trim
			i = strProvincia.LastIndexOf(" ")

			If i >= 0 Then
				If ModFuncionesCadenas.EsCadenaSoloLetras(strProvincia.Substring(i, strProvincia.Length - i)) = False Then
					strProvincia = STRCAD.Substring(0, i + 1).Trim
				End If
			End If
		Else
			strProvincia = STRCAD.Trim
		End If

		If ModFuncionesCadenas.EsCadenaSoloLetras(strProvincia) Then bDatoAsignado = True
		_DNI.Provincia = ModFuncionesCadenas.ArreglarInicioLocyProvincia(strProvincia)
		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Parses the second machine-readable line. Spaces are removed, an "IVI" at index 7, the sex
	''' position, becomes "M", and lines over 30 characters get that fix everywhere. The index of
	''' the first "&lt;" picks the layout, and the standard one has it at 18: birth date 0-5, check
	''' digit 6, sex 7, expiry 8-13, check digit 14, country 15-17, and the composite check digit
	''' last. For example, "9001015IVI3001011ESP&lt;&lt;&lt;" becomes
	''' "9001015M3001011ESP&lt;&lt;&lt;", with "&lt;" at 18.
	''' </summary>
	Private Function AsignarSegundaLineaICaODniB(ByVal STRCAD As String) As Boolean
		Dim bDatoAsignado As Boolean = False
		Dim STRNAC As String = ""
		If String.IsNullOrEmpty(STRCAD) Then Return (bDatoAsignado)

		STRCAD = STRCAD.Replace(" ", "")
		'por estar leido SI < M < te cargas el IVI (de IVISA)

		If STRCAD.Length > 11 AndAlso STRCAD.Substring(7, 3) = "IVI" Then
			STRCAD = STRCAD.Substring(0, 7) & "M" & STRCAD.Substring(10, STRCAD.Length - 10)
		End If

		If STRCAD.Length > 30 Then
			STRCAD = STRCAD.Replace("/IVI", "7M")
			STRCAD = STRCAD.Replace("IVI", "M")
		End If

		Dim posStop As Integer = STRCAD.IndexOf("<")

		If posStop = -1 Then Return (bDatoAsignado)

		Select Case posStop

			Case 18 'NORMAL.. SIN ESPACIOS LEIDOS..
				_DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
				_DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
				_DNI.SexoOCRB = STRCAD.Substring(7, 1)
				_DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 6))
				_DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(14, 1))
				_DNI.CodigoPaisOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(15, 3))
				_DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
				bDatoAsignado = True
			' A "<" at 15-17 keeps the fixed fields before it, takes the country from the three
			' characters after the "<", and does not read the composite digit, so the return stays
			' False. At 8-14, only the birth date, its check digit and the sex are kept, with a
			' digit sex becoming "M"; at 6-7, only the birth date is kept.
			Case Is < 18
				If posStop >= 15 Then
					'De la misma forma que en el primer DNI, en el segundo DNI tendremos la confusión del Nacionalidad siempre que tengamos
					'espacios y por tanto OCRB con tres posiciones distintas. En este caso vamos a eliminar los espacios y hacer todo el 
					'texto igual, de modo que utilizamos la nacionalidad de la primera cara, con la esperanza de que sea mas fiable que 
					'los 3 caracteres leidos en esta posición.
					_DNI.CodigoPaisOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(posStop + 1, 3))
					_DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
					_DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
					_DNI.SexoOCRB = STRCAD.Substring(7, 1)
					_DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 6))
					_DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(14, 1))

				ElseIf posStop >= 8 Then
					_DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
					_DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
					_DNI.SexoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(7, 1))

					If IsNumeric(_DNI.SexoOCRB) Then _DNI.SexoOCRB = "M"

				ElseIf posStop >= 6 Then
					_DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
				End If

			' A "<" at 19 or 20 means one extra character earlier in the line. At 20 the birth
			' date is read from 7 characters and the sex is set to "M". At 19, either characters 7
			' and 8 are digits and the sex is set to "M", or a letter at index 8 is the sex and
			' the birth date takes 7 characters; any other shape stores nothing, and from 21 up no
			' case matches.
			Case Is <= 20
				If posStop = 20 Then
					'En el caso de que venga leido sin espacios correctamente.
					_DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 7))
					_DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(7, 1))
					_DNI.SexoOCRB = "M"
					_DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(10, 6))
					_DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(16, 1))
					_DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)
					_DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
					bDatoAsignado = True

					_DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))

				ElseIf posStop = 19 Then

					If IsNumeric(STRCAD.Substring(7, 2)) Then 'no tiene espacio entre el 13 y la M de la línea ICAO
						'eDNI ESPAÑOL.
						_DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
						_DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
						_DNI.SexoOCRB = "M"
						_DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(9, 6))
						_DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(15, 1))
						_DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
						_DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
						bDatoAsignado = True
					ElseIf Char.IsLetter(STRCAD(8)) Then
						'El del pais tiene espacio
						_DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 7))
						_DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(7, 1))
						_DNI.SexoOCRB = STRCAD(8)
						_DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(9, 6))
						_DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(15, 1))
						_DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
						_DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
						bDatoAsignado = True
					End If
				End If
		End Select

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Parses the names line of the machine-readable zone. Spaces are removed, and a trailing
	''' "&lt;" sets EstaNombreCompletoMRZ. Text after "&lt;&lt;" becomes the given name, with
	''' fillers turned into spaces, and the part before it is split on "&lt;" into surnames. For
	''' example, "GARCIA&lt;LOPEZ&lt;&lt;JUAN&lt;&lt;&lt;" gives GARCIA, LOPEZ and JUAN. All three
	''' fields finally go through the OCRB name helper, and a line without "&lt;" returns False with
	''' nothing stored.
	''' </summary>
	Private Function AsignarTerceraLineaICaODniB(ByVal STRCAD As String) As Boolean
		Dim bDatoAsignado As Boolean = False
		Dim strTempNombrePropio As String = ""

		If String.IsNullOrEmpty(STRCAD) Then Return (bDatoAsignado)
		Dim posStop As Integer = STRCAD.IndexOf("<")

		If posStop = -1 Then Return (bDatoAsignado)

		STRCAD = STRCAD.Replace(" ", "")

		If STRCAD.EndsWith("<") Then
			_DNI.EstaNombreCompletoMRZ = True
		Else
			_DNI.EstaNombreCompletoMRZ = False
		End If

		posStop = STRCAD.IndexOf("<<")

		If posStop >= 0 Then
			strTempNombrePropio = STRCAD.Substring(posStop, STRCAD.Length - posStop)
			strTempNombrePropio = strTempNombrePropio.Replace("<", " ").Trim
			_DNI.NombrePropioCaraOCRB = strTempNombrePropio

			'Esto con el DNI americano es muy fiable.
			Dim arr() As String = STRCAD.Substring(0, posStop).Split(CChar("<"))
			Select Case arr.Length
				Case 2
					_DNI.NombreApellidoPrimeroOCRB = arr(0)
					_DNI.NombreApellidoSegundoOCRB = arr(1)
					bDatoAsignado = True
				' With three parts, a middle part that is an article opens the second surname; for
				' example, GARCIA, DE, LOPEZ gives GARCIA and "DE LOPEZ" if EsArticulo accepts
				' "DE". Otherwise the middle part joins the first surname, and
				' NombreApellidoPrimeroConfianza is set to 22 when the first part is not an
				' article. This case leaves the return False.
				Case 3
					_DNI.NombreApellidoSegundoOCRB = arr(2)
					'Puede ser que se haya leido un simple .
					_DNI.NombreApellidoPrimeroOCRB = arr(0)
					If ModExpresionesRegulares.EsArticulo(arr(1)) Then
						_DNI.NombreApellidoSegundoOCRB = arr(1) & " " & arr(2)
					Else
						_DNI.NombreApellidoPrimeroOCRB = arr(0) & " " & arr(1)
						If ModExpresionesRegulares.EsArticulo(arr(0)) = False Then _DNI.NombreApellidoPrimeroConfianza = 22
					End If
				Case Is < 2
					_DNI.NombreApellidoPrimeroOCRB = arr(0)
					bDatoAsignado = True
				Case Is > 3
					_DNI.NombreApellidoSegundoOCRB = arr(arr.GetUpperBound(0))
					_DNI.NombreApellidoPrimeroOCRB = arr(0)

					For i = 1 To arr.GetUpperBound(0) - 1
						_DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & arr(i)
					Next
					bDatoAsignado = True
			End Select

		Else
			' Without "<<" there is no given name. Part 0 opens the first surname, articles after
			' it are added, and the first non-article is also added and closes it; the next part
			' starts the second surname and the rest follow it. For example, if no part is an
			' article, "GARCIA<LOPEZ<PEREZ" gives "GARCIA LOPEZ" and "PEREZ".
			Dim arr() As String = STRCAD.Split(CChar("<"))

			_DNI.NombreApellidoPrimeroOCRB = arr(0)
			posStop = 0

			For i = 1 To arr.GetUpperBound(0)
				If posStop = 0 Then
					If ModExpresionesRegulares.EsArticulo(arr(i)) Then
						_DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & arr(i)
					Else
						_DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & arr(i)

						posStop = 1
					End If
				ElseIf posStop = 1 Then
					_DNI.NombreApellidoSegundoOCRB = arr(i)
					bDatoAsignado = True
					posStop = 2
				Else
					_DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoSegundoOCRB & " " & arr(i)
				End If
			Next
		End If


		' If the last word of the first surname has at most 3 characters and is an article, it
		' moves to the front of the second surname. The word before it moves too when it is also
		' an article, so particles end up with the surname that follows them.
		If String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) = False And String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) = False Then
			Dim posUltimoBlanco As Integer = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ")
			If posUltimoBlanco > 0 AndAlso _DNI.NombreApellidoPrimeroOCRB.Length - posUltimoBlanco <= 4 Then
				Dim LastWord As String
				Dim trozos = _DNI.NombreApellidoPrimeroOCRB.Split(CChar(" "))
				LastWord = trozos(trozos.GetUpperBound(0))

				If ModExpresionesRegulares.EsArticulo(LastWord) Then
					_DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(posUltimoBlanco, _DNI.NombreApellidoPrimeroOCRB.Length - posUltimoBlanco).Trim & " " & _DNI.NombreApellidoSegundoOCRB
					_DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, posUltimoBlanco).Trim

					If trozos.Length >= 3 Then
						LastWord = trozos(trozos.GetUpperBound(0) - 1)
						If ModExpresionesRegulares.EsArticulo(LastWord) Then
							_DNI.NombreApellidoSegundoOCRB = trozos(trozos.GetUpperBound(0) - 1) & " " & _DNI.NombreApellidoSegundoOCRB
							_DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - trozos(trozos.GetUpperBound(0) - 1).Length)
						End If
					End If
				End If
			End If
		End If

		_DNI.NombrePropioCaraOCRB = ModFuncionesCadenas.ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
		_DNI.NombreApellidoPrimeroOCRB = ModFuncionesCadenas.ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
		_DNI.NombreApellidoSegundoOCRB = ModFuncionesCadenas.ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)
		Return (bDatoAsignado)
	End Function

	''' <summary>
	''' The address is stored after the accent, syllable and street-type fixes, in that order, and
	''' replaces any earlier value.
	''' </summary>
	Public Sub AsignarDomicio(ByVal scad As String)

		_DNI.Domicilio = ModFuncionesCadenas.QuitarAcentosLeidosOCR(scad)
		_DNI.Domicilio = ModFuncionesCadenas.ArreglarSilabas(_DNI.Domicilio).Trim
		_DNI.Domicilio = ModFuncionesCadenas.ArreglarCodigoVias(_DNI.Domicilio)

	End Sub

	Public Function EsCaraBLeidaenColumnas(ByVal arrLin() As String) As Boolean

		If arrLin.GetUpperBound(0) = 10 AndAlso ModExpresionesRegulares.EsLineaSexo(arrLin(6)) AndAlso arrLin(8).IndexOf("<") > 0 Then
			Return True
		Else
			Return (False)
		End If
	End Function

	''' <summary>
	''' Reads the first machine-readable line of the national card with spaces and fillers removed.
	''' If more than 10 characters remain, the last 10 are a check digit followed by the 9-character
	''' number: 8 digit-fixed characters and one letter-fixed character. For example, a stripped
	''' "IDESPBAA000589512345678Z" gives check digit "5" and number "12345678Z". Shorter lines store
	''' nothing.
	''' </summary>
	Private Function AsignarPrimeraLineaICAO_eDni(ByVal STRCAD As String) As Boolean
		Dim bDatoAsignado As Boolean = False
		Dim STRTEMP As String = ""

		STRTEMP = STRCAD.Replace(" ", "")
		STRTEMP = STRTEMP.Replace("<", "")

		If STRTEMP.Length > 10 Then
			STRTEMP = Right(STRTEMP, 10)
			_DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Left(STRTEMP, 1))
			_DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRTEMP.Substring(1, 8)) & ModFuncionesCadenas.ArreglarPosibleLetras(STRTEMP.Substring(9, 1))
			bDatoAsignado = True
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Splits a "nation code" text whose first three characters are not numeric. The last three
	''' characters become CodigoPaisCaraA and the rest becomes Nacion; for example, "PERUPER" gives
	''' "PERU" and "PER".
	''' </summary>
	Private Function AsignarPaisNac(ByVal strcad As String) As Boolean
		Dim bDatoAsignado As Boolean = False
		If strcad.Length > 3 And IsNumeric(strcad.Substring(0, 3)) = False Then
			_DNI.CodigoPaisCaraA = Right(strcad, 3)
			_DNI.CodigoPaisCaraA = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA))
			_DNI.Nacion = strcad.Substring(0, strcad.Length - 3)
			_DNI.Nacion = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.Nacion))
			bDatoAsignado = True
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Reads the first machine-readable line of the residence permit with spaces removed. The first
	''' "&lt;" must not be at index 0, the character just before it is the check digit, and the
	''' number lies between the first and second "&lt;". A 9-character number is rebuilt as a
	''' leading "0" (when read as "0" or "O") or letter-fixed character, 7 digit-fixed characters
	''' and a letter-fixed last one; other lengths are stored raw and return False. For example,
	''' "ABC5&lt;X1234567L&lt;&lt;" gives check digit "5" and number from "X1234567L".
	''' </summary>
	Private Function AsignarPrimeraLineaICAO_PResidencia(ByVal STRCAD As String) As Boolean

		Dim bDatoAsignado As Boolean = False
		Dim STRTEMP As String = ""

		Dim posStop = 0
		Dim posFinNumero As Integer = 0

		STRCAD = STRCAD.Replace(" ", "")
		STRTEMP = STRCAD
		posStop = STRTEMP.IndexOf("<")

		If posStop <= 0 Then Return (False)

		If posStop < STRTEMP.Length Then
			'Hay documento sin < final
			posFinNumero = STRTEMP.IndexOf("<", posStop + 1)

			If posFinNumero <= 0 Then Return (False)
			_DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRTEMP.Substring(posStop - 1, 1))
			STRTEMP = STRTEMP.Substring(posStop + 1, posFinNumero - posStop - 1)
			If STRTEMP.Length = 9 Then
				If CStr(STRTEMP.Chars(0)) = "0" Or CStr(STRTEMP.Chars(0)) = "O" Then
					_DNI.NumerDocumentoOCRB = "0" & ModFuncionesCadenas.ArreglarPosibleNumero(STRTEMP.Substring(1, 7)) & ModFuncionesCadenas.ArreglarPosibleLetras(STRTEMP.Substring(8, 1))
				Else
					_DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRTEMP.Substring(0, 1)) & ModFuncionesCadenas.ArreglarPosibleNumero(STRTEMP.Substring(1, 7)) & ModFuncionesCadenas.ArreglarPosibleLetras(STRTEMP.Substring(8, 1))

				End If
				bDatoAsignado = True
			Else
				_DNI.NumerDocumentoOCRB = STRTEMP
			End If
		End If

		'Los DNI continuan hasta 30 caracteres. El de extranjeria hasta 15, por tanto, si se sobrepasa, es soporte.
		If STRCAD.Length > 15 Then

			' A line over 30 characters that does not start with "I" loses its first character
			' before slicing. The support number is then the 9 characters from index 5, and if
			' they contain fillers, those are removed and the character at index 13 is appended.
			If STRCAD.Length > 30 AndAlso STRCAD.StartsWith("I") = False Then STRCAD = STRCAD.Substring(1, STRCAD.Length - 1)

			_DNI.NumeroSoporte = STRCAD.Substring(5, 9)

			If String.IsNullOrEmpty(_DNI.NumeroSoporte) = False AndAlso _DNI.NumeroSoporte.Contains("<") Then
				_DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("<", "") & STRCAD.Substring(13, 1)
			End If
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Returns True for a line of more than 8 characters that is not numeric and contains one of
	''' the listed words or spellings.
	''' </summary>
	Private Function EsLineaMotivoExpedicion(ByVal strcad As String) As Boolean
		Dim bDatoAsignado As Boolean = False

		If strcad.Length > 8 AndAlso IsNumeric(strcad) = False Then

			If strcad.IndexOf("RESIDENCIA") >= 0 OrElse strcad.IndexOf("RESDENCIA") >= 0 OrElse strcad.IndexOf("TRABAJO") >= 0 Then
				bDatoAsignado = True
			ElseIf strcad.IndexOf("RESDEN") >= 0 OrElse strcad.IndexOf("RESDENCIA") >= 0 OrElse strcad.IndexOf("RESIDENCUX") >= 0 OrElse strcad.IndexOf("RESIQENCIA") >= 0 OrElse strcad.IndexOf("REQDENQA") >= 0 Then
				bDatoAsignado = True
			End If
		End If

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Reads nationality and birth date split on single spaces. With one token: numeric means a
	''' date, letters only means a nation, and otherwise a token over 8 characters gives its last 8
	''' as the date. Two tokens are nation then date. With more, tokens before the first numeric one
	''' form the nation and are joined from there as the date; with no numeric token, the last one
	''' is the date. For example, "SUIZA 07 03 2008" gives "SUIZA" and "07032008", and "SUIZA
	''' 07/03/2008" (with an empty middle token) gives "SUIZA" and "07/03/2008". It returns True for
	''' any non-empty input.
	''' </summary>
	Private Function AsignarNacionalidadyFecNac_NIE(ByVal strcad As String) As Boolean
		Dim bDatoAsignado As Boolean = False
		Dim res() As String = Nothing

		If String.IsNullOrEmpty(strcad) Then Return (bDatoAsignado)
		'CASO 1: SUIZA  07/03/2008
		'CASO 2: CHINA  110928
		'CASO 3: URUGUAY SPANDAU-BERLIN GERMANY
		'CASO 4: SUIZA 01/04/2017
		res = strcad.Split(" "c)

		If res.Length = 1 Then
			bDatoAsignado = False

			If IsNumeric(res(0)) Then
				'CASO 2
				_DNI.FechaNacimientoCaraA = res(0).Trim
			ElseIf ModFuncionesCadenas.EsCadenaSoloLetras(res(0)) Then
				'CASO 2 Si solo hay letras
				_DNI.Nacion = res(0)
			ElseIf res(0).Length > 8 Then
				'CASO 3 Y 4
				_DNI.Nacion = res(0).Substring(0, res(0).Length - 8)
				_DNI.FechaNacimientoCaraA = res(0).Substring(res(0).Length - 8, 8)
			End If

		ElseIf res.Length = 2 Then
			_DNI.Nacion = res(0).Trim
			_DNI.FechaNacimientoCaraA = res(1).Trim

		Else
			Dim strnac As String = ""
			Dim strFechaNac As String = ""

			'Comprimir espacios *******************************
			Dim i = 0
			For i = 0 To res.GetUpperBound(0)
				If i = res.GetUpperBound(0) Then
					strFechaNac = res(i)
				Else
					If IsNumeric(res(i)) Then
						Exit For
					Else
						strnac = strnac & " " & res(i)
					End If
				End If
			Next

			If i < res.GetUpperBound(0) Then
				For j As Integer = i To res.GetUpperBound(0)
					strFechaNac = strFechaNac & res(j)
				Next
			End If

			_DNI.Nacion = strnac.Trim
			_DNI.FechaNacimientoCaraA = strFechaNac.Trim

		End If

		If String.IsNullOrEmpty(_DNI.Nacion) = False Then _DNI.Nacion = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.Nacion)
		If String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) = False Then _DNI.FechaNacimientoCaraA = ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.FechaNacimientoCaraA)

		bDatoAsignado = True

		Return (bDatoAsignado)
	End Function

	''' <summary>
	''' Takes the province from a NIE line. "IXESP" or "IXESF" is removed where present; otherwise
	''' the text before the last space is kept. It returns True for any non-empty input.
	''' </summary>
	Private Function AsignarProvincia_NIECaraA(ByVal strcad As String) As Boolean
		Dim bDatoAsignado As Boolean = False
		Dim i = 0

		If String.IsNullOrEmpty(strcad) Then Return (bDatoAsignado)
		'PROV X como en Corua, Illes Balears, Gipuzkoa

		If strcad.IndexOf("IXESP") >= 0 Then
			_DNI.Provincia = strcad.Replace("IXESP", "").Trim
		ElseIf strcad.IndexOf("IXESF") >= 0 Then
			_DNI.Provincia = strcad.Replace("IXESF", "")
		Else
			i = strcad.LastIndexOf(" ")
			_DNI.Provincia = strcad.Substring(0, i).Trim
		End If

		bDatoAsignado = True
		Return (bDatoAsignado)
	End Function

	''' <summary>
	''' Handles two layouts. Without bObtenerNie, the last two characters are the sex, and the date
	''' comes from ModExpresionesRegulares, falling back to the 8 characters after the first space
	''' and then to the first 8. With it, a line of at least four tokens gives the sex (last token),
	''' the date (second last) and number text appended to NumerDocumentoCaraA from every token
	''' before the third last; for example, "X1234567L ESP 01012030 M" adds "X1234567L" and leaves
	''' "ESP" unused. Both fields are written even when empty, and any non-empty input returns True.
	''' </summary>
	Private Function AsignarFechaCadySexo_NIECaraA(ByVal strcad As String, ByVal bObtenerNie As Boolean) As Boolean

		Dim bDatoAsignado As Boolean = False
		Dim strFecha As String = ""
		Dim strSexo As String = ""
		Dim i = 0

		If String.IsNullOrEmpty(strcad) Then Return (bDatoAsignado)

		If bObtenerNie = False Then
			strSexo = strcad.Substring(strcad.Length - 2, 2)
			strFecha = ModExpresionesRegulares.ObtenerFechaNacDniCarB(strcad)

			If strFecha = "" Then
				i = strcad.IndexOf(" ")
				If i > 0 AndAlso (strcad.Length - i) >= 8 Then strFecha = strcad.Substring(i + 1, 8).Trim
				If strFecha = "" Then strFecha = strcad.Substring(0, 8)
			End If

		Else
			Dim res() As String = strcad.Split(" "c)
			If res.Length >= 4 Then
				strSexo = res(res.GetUpperBound(0))
				strFecha = res(res.GetUpperBound(0) - 1)

				'corrige numero IDE 
				For i = 0 To res.GetUpperBound(0) - 3
					_DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoCaraA & res(i)
				Next i
			End If
		End If

		_DNI.FechaCaducidad = ModFuncionesCadenas.ArreglarPosibleNumero(strFecha.Trim)
		_DNI.SexoCaraB = strSexo.Trim
		bDatoAsignado = True

		Return (bDatoAsignado)

	End Function

	''' <summary>
	''' Counts lines containing "&lt;" or "IXESP", scanning from the last line upward. Lines without
	''' them do not stop the scan, and the count stops at 4, so the result is 0 to 4.
	''' </summary>
	Public Function NumeroLineasIcao_NIE(ByVal pArrOCR() As String) As Integer
		Dim numero As Integer, stempLinea As String = ""

		For i = pArrOCR.GetUpperBound(0) To 0 Step -1
			stempLinea = pArrOCR(i)
			If stempLinea.IndexOf("<") >= 0 OrElse stempLinea.IndexOf("IXESP") >= 0 Then numero += 1
			If numero >= 4 Then Exit For
		Next

		Return (numero)
	End Function

	''' <summary>
	''' Finds the front-face document number by scanning from the last line upward. The first line
	''' with at least 9 characters, once spaces and line feeds are removed, gives its last 9; for
	''' example, "X 12345678Z" gives "12345678Z". Shorter lines of more than 2 characters passed on
	''' the way are kept. If the number is still empty, those are tried in bottom-up order, a 7- or
	''' 8-character line taking the whole text, so the last one to qualify (the highest on the card)
	''' wins.
	''' </summary>
	Friend Function ObtenerDatos_CaraA_Numero(ByVal arrOCRLimp() As String) As Resultado

		Dim objResultado As New Resultado
		Dim STRCAD As String = ""
		Dim strLinea As String = ""

		objResultado.Codigo = EResultado.Correcto
		Dim bDatos_eDNI_A_Asignados As Boolean = False

		Dim i = arrOCRLimp.GetUpperBound(0)
		Dim colSinNumDoc As New Collection

		Try
			'lo busca en la parte superior
			While i >= 0
				strLinea = arrOCRLimp(i).Replace(" ", "").Replace(vbLf, "").Trim

				'pARA LOS CASOS EN LOS QEU LE HA PASADO 12345678A 30/12/2019 ISTANBUL TURKIYE DIPLOMATICO 
				If bDatos_eDNI_A_Asignados = False AndAlso strLinea.Length >= 9 Then
					_DNI.NumerDocumentoCaraA = Right(strLinea, 9)
					bDatos_eDNI_A_Asignados = True
					Exit While
				End If

				If bDatos_eDNI_A_Asignados = False AndAlso strLinea.Replace(" ", "").Length > 2 Then
					colSinNumDoc.Add(strLinea)
				End If

				bDatos_eDNI_A_Asignados = False
				i = i - 1

			End While

			If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then

				For Each strLinea In colSinNumDoc
					STRCAD = strLinea.Replace(" ", "")

					If STRCAD.Length = 8 Or STRCAD.Length = 7 Then
						_DNI.NumerDocumentoCaraA = STRCAD
					ElseIf STRCAD.Length > 8 And STRCAD.Length < 11 Then
						STRCAD = Right(STRCAD, 9)
						_DNI.NumerDocumentoCaraA = STRCAD
					End If
				Next
			End If

			_DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoCaraA.Trim

		Catch ex As Exception

		End Try

		Return (objResultado)

	End Function
End Class
