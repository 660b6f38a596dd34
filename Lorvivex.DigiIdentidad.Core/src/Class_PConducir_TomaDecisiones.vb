''' <summary>
''' Refines the fields of an identity document after reading. It normalizes names, birth province
''' and document number, and gives each a confidence score (here 0, 25, 92 or 100).
''' TomaDecisionesDatos handles names, birthplace and dates, and TomaDecisionesNumeroDoc validates
''' and repairs the document number. CorrecionesNumeroDocEspanna applies a further prefix correction
''' to a nine-character number. All three edit the same wrapped document and always return a
''' Resultado coded Correcto, so outcomes are read from the confidence fields. When no prefix fix
''' applies, CorrecionesNumeroDocEspanna validates NumerDocumentoOCRB as it stands, so its result
''' depends on what earlier calls left there.
''' </summary>
Friend Class Class_PConducir_TomaDecisiones

#Region "Miembros Privados"
    ''' <summary>
    ''' Document that every method reads and rewrites; only the constructor assigns it.
    ''' </summary>
    Private Property _DNI As ntnDocumentoIdentidad
#End Region

    ''' <summary>
    ''' Takes Object and relies on the assignment converting it to ntnDocumentoIdentidad, so an
    ''' incompatible value fails at run time.
    ''' </summary>
    Public Sub New(ByVal DNI As Object)
        _DNI = DNI
    End Sub

    ''' <summary>
    ''' Foreign documents only get names and dates decided. Others have the birth province
    ''' normalized and, for non-Spanish birthplaces, "IVI" in names rewritten as "M".
    ''' </summary>
    Public Function TomaDecisionesDatos(Optional ByVal EsExtranjero As Boolean = False) As Resultado
        TomaDecisionesDatos = New Resultado With {.Codigo = EResultado.Correcto}
        ' A failing statement, such as Replace on a name that is Nothing, is skipped and the next
        ' one runs, so later decisions still happen and the result stays Correcto.
        On Error Resume Next

        If EsExtranjero Then

            ModTomaDecisionesGeneral.DecidirNombrePropio(_DNI)
            ModTomaDecisionesGeneral.DecidirApellidoPrimero(_DNI)
            ModTomaDecisionesGeneral.DecidirApellidoSegundo(_DNI)
            ' The province read from a foreign document is accepted as a country with full
            ' confidence, without any dictionary check.
            Me._DNI.ProvinciaNacimientoConfianza = 100
            Me._DNI.ProvinciaNacimientoEsUnPais = True
            ModTomaDecisionesFechas.LimpiarFechasNoValidas(_DNI)
            ModTomaDecisionesFechas.AsignarFechasConfianza(_DNI)
            Exit Function
        End If

        ModTomaDecisionesGeneral.DecidirNombrePropio(_DNI)
        ModTomaDecisionesGeneral.DecidirApellidoPrimero(_DNI)
        ModTomaDecisionesGeneral.DecidirApellidoSegundo(_DNI)


        'Comprobamos si el nombre completo sale en la MRZ
        Me._DNI.EstaNombreCompletoMRZ = True

        'Aquí damos por hecho que la provincia va a venir en formato identificador de pais ISO: Ej España=ESP
        'Pero si lo que vien son 3 letras y no coincide con ningun pais significa que el dato no es fiable
        'OmR-Mejora--> AQUI decidimos que si es una cadena vacia se pondra ESPAÑA, si es un 0 se pondra tambien
        'si es ESTADO ESPAÑOL O ESP o cualquier variante del pais se pondra ESPAÑA
        'Para el resto de tipos entendemos que es extranjero y los dejamos en manos de la busqueda fuzzy del Diccionario de paises
        If String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) OrElse _DNI.ProvinciaNacimiento = "0" Then
            ' An empty value or "0" is taken as Spain.
            Me._DNI.ProvinciaNacimiento = "ESPAÑA"
            Me._DNI.ProvinciaNacimientoConfianza = 100
            Me._DNI.ProvinciaNacimientoEsUnPais = True
        ElseIf String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) OrElse Not _DNI.ProvinciaNacimiento.StartsWith("ESP", StringComparison.Ordinal) Then
            Me._DNI.ProvinciaNacimientoEsUnPais = True
            If Diccionarios.Paises.ExisteClave(_DNI.ProvinciaNacimiento) = True Then
                Me._DNI.ProvinciaNacimientoConfianza = 100
            Else

                Dim ProvinciaCorregida = Diccionarios.Paises.ObtenerCorreccion(_DNI.ProvinciaNacimiento)
                If Not String.IsNullOrEmpty(ProvinciaCorregida) Then
                    Me._DNI.ProvinciaNacimiento = ProvinciaCorregida
                    Me._DNI.ProvinciaNacimientoConfianza = 100
                Else
                    Me._DNI.ProvinciaNacimientoConfianza = 0
                End If
            End If
        Else
            ' Any value starting with "ESP", such as "ESP" or "ESPAÑA" itself, becomes ESPAÑA.
            Me._DNI.ProvinciaNacimiento = "ESPAÑA"
            Me._DNI.ProvinciaNacimientoConfianza = 100
            Me._DNI.ProvinciaNacimientoEsUnPais = True
        End If

        ' Only birthplaces other than ESPAÑA reach the IVI rewrite, which replaces every
        ' occurrence, e.g. "IVIARTA" becomes "MARTA".
        If Me._DNI.ProvinciaNacimiento <> "ESPAÑA" Then

            ' For RUS, LTU, UKR or FIN cards only the Bis variants are rewritten, so the main
            ' field keeps the original reading alongside the corrected one.
            If _DNI.CodigoPais <> "RUS" AndAlso _DNI.CodigoPais <> "LTU" AndAlso _DNI.CodigoPais <> "UKR" AndAlso _DNI.CodigoPais <> "FIN" Then 'NO es una tarjeta Rusa, Lituana, Ucraniana o Finlandesa
                ' A name for which EsNombreApellidosExtranjeroconIVI returns True keeps "IVI" in
                ' both fields.
                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombreApellidoPrimero) Then
                    _DNI.NombreApellidoPrimero = _DNI.NombreApellidoPrimero.Replace("IVI", "M")
                    _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.Replace("IVI", "M")
                End If

                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombreApellidoSegundo) Then
                    _DNI.NombreApellidoSegundo = _DNI.NombreApellidoSegundo.Replace("IVI", "M")
                    _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Replace("IVI", "M")
                End If

                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombrePropio) Then
                    _DNI.NombrePropio = _DNI.NombrePropio.Replace("IVI", "M")
                    _DNI.NombrePropioBis = _DNI.NombrePropioBis.Replace("IVI", "M")
                End If
            Else
                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombreApellidoPrimero) Then

                    _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.Replace("IVI", "M")
                End If

                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombreApellidoSegundo) Then

                    _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Replace("IVI", "M")
                End If

                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombrePropio) Then

                    _DNI.NombrePropioBis = _DNI.NombrePropioBis.Replace("IVI", "M")
                End If

            End If
        End If

        'esta función está en OMR-754, en el control de la nacionalidad, 
        ' los extranjeros no suelen tener la MRZ
        ModTomaDecisionesFechas.LimpiarFechasNoValidas(_DNI)

        ' Same clean-then-score order as the foreign branch.
        ModTomaDecisionesFechas.AsignarFechasConfianza(_DNI)

    End Function

    ''' <summary>
    ''' Foreign numbers get a length-based confidence only: more than 7 characters gives 92, e.g.
    ''' "AB123456" (8 characters), otherwise 25.
    ''' </summary>
    Public Function TomaDecisionesNumeroDoc(ByVal EsExtranjero As Boolean) As Resultado
        TomaDecisionesNumeroDoc = New Resultado With {.Codigo = EResultado.Correcto}
        On Error Resume Next

        If EsExtranjero Then
            If Not String.IsNullOrEmpty(_DNI.NumeroDocumento) AndAlso _DNI.NumeroDocumento.Length > 7 Then

                _DNI.NumeroDocumentoConfianza = 92
            Else
                _DNI.NumeroDocumentoConfianza = 25
            End If
            Exit Function
        End If


        ' Spanish numbers must have exactly 9 characters. Any other length, including empty, gets
        ' confidence 0 and leaves NumeroDocumento unchanged.
        If Not String.IsNullOrEmpty(_DNI.NumeroDocumento) AndAlso _DNI.NumeroDocumento.Length = 9 Then
            'Si es un num.DNI valido

            If Not Char.IsLetter(_DNI.NumeroDocumento(_DNI.NumeroDocumento.Length - 1)) Then
                ' The candidate keeps the first character as read and passes characters 2 to 8
                ' through ArreglarPosibleNumero. A non-letter last character is passed through
                ' ArreglarPosibleLetras.
                _DNI.NumerDocumentoOCRB = _DNI.NumeroDocumento.Substring(0, 1) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(1, 7)) & ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(8, 1))
            Else
                ' A trailing letter is kept as read.
                _DNI.NumerDocumentoOCRB = _DNI.NumeroDocumento.Substring(0, 1) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(1, 7)) & _DNI.NumeroDocumento.Substring(8, 1)
            End If
            ' The parentheses make the argument an expression, so ComprobarNumDoc cannot write
            ' back into NumerDocumentoOCRB. Passing either this MRZ check or the check without
            ' validator digits adopts the candidate with confidence 100.
            If ComprobarNumDoc(ModBasNIF.TipoDNIEnum.MRZ, (_DNI.NumerDocumentoOCRB), "") Then
                _DNI.NumeroDocumentoConfianza = 100
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB

            ElseIf ComprobarNumDoc(ModBasNIF.TipoDNIEnum.MRZSinDigValidadores, (_DNI.NumerDocumentoOCRB), "") Then
                _DNI.NumeroDocumentoConfianza = 100
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
            Else

                ' If both checks fail, a number that starts with a digit and ends in "H" is
                ' retried. The retry passes the first 8 characters through ArreglarPosibleNumero
                ' and appends "M", and is kept only if the MRZ check passes.
                If Not Char.IsLetter(_DNI.NumeroDocumento(0)) Then
                    If _DNI.NumeroDocumento.EndsWith("H") = True Then
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(0, 8)) & "M"
                        If ComprobarNumDoc(ModBasNIF.TipoDNIEnum.MRZ, (_DNI.NumerDocumentoOCRB), "") Then
                            _DNI.NumeroDocumentoConfianza = 100
                            _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                        Else
                            _DNI.NumeroDocumentoConfianza = 0
                        End If
                    Else
                        _DNI.NumeroDocumentoConfianza = 0
                    End If
                Else
                    ' A number starting with a letter still takes the rebuilt candidate, but with
                    ' confidence 0.
                    _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                    _DNI.NumeroDocumentoConfianza = 0
                End If
            End If
        Else
            _DNI.NumeroDocumentoConfianza = 0
        End If
    End Function

    ''' <summary>
    ''' Rewrites a nine-character number starting with "49" or "40" to start with "48", e.g.
    ''' "40123456X" becomes "48123456X", then validates NumerDocumentoOCRB.
    ''' </summary>
    Public Function CorrecionesNumeroDocEspanna() As Resultado
        CorrecionesNumeroDocEspanna = New Resultado With {.Codigo = EResultado.Correcto}
        On Error Resume Next

        If Not String.IsNullOrEmpty(_DNI.NumeroDocumento) AndAlso _DNI.NumeroDocumento.Length = 9 Then
            'Si es un num.DNI valido

            'Corrección OMR-1186 y OMR-1212 (no es por tema de letras)
            If _DNI.NumeroDocumento.StartsWith("49") OrElse _DNI.NumeroDocumento.StartsWith("40") Then
                _DNI.NumerDocumentoOCRB = "48" & _DNI.NumeroDocumento.Substring(2, _DNI.NumeroDocumento.Length - 2)
            End If
            ' Without a matching prefix, NumerDocumentoOCRB keeps whatever value it already holds,
            ' such as one set by TomaDecisionesNumeroDoc, and that value is checked. Failing both
            ' checks leaves NumeroDocumento and its confidence unchanged.
            If ComprobarNumDoc(ModBasNIF.TipoDNIEnum.MRZ, (_DNI.NumerDocumentoOCRB), "") Then
                _DNI.NumeroDocumentoConfianza = 100
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB

            ElseIf ComprobarNumDoc(ModBasNIF.TipoDNIEnum.MRZSinDigValidadores, (_DNI.NumerDocumentoOCRB), "") Then
                _DNI.NumeroDocumentoConfianza = 100
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB

            End If

        End If

    End Function

End Class
