' Extracts fields from the cleaned OCR lines of an older identity card and writes them onto the
' document object passed to the constructor, while the returned Resultado only carries a status
' code. Front-side parsing walks the lines bottom-up and tries each line, in order, as second
' surname, given name, document number and dictionary-checked first surname. Lines that match
' nothing are kept for a second pass that fills any name fields still empty. Back-side parsing
' scans bottom-up for the sex marker. Both methods start at Correcto and still return it when an
' exception is caught.
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Friend Class ClassDniAntiguo_ObtenerDatos

    ''' <summary>
    ''' Shared target: every step checks whether a field here is still empty before filling it, so
    ''' the first line to qualify wins.
    ''' </summary>
    Private Property _DNI As ntnDocumentoIdentidad

    Public Sub New(DNI As Object)
        _DNI = CType(DNI, ntnDocumentoIdentidad)
    End Sub

    Public Function ObtenerDatos_DniAntiguoA(arrOCRLimp As String()) As Resultado
        Dim res As New Resultado
        Dim strTmp As String = ""
        res.Codigo = EResultado.Correcto

        Dim asignado As Boolean = False

        Dim i As Integer = 0

        ' Lines that matched no field in the first pass, kept in bottom-to-top order for the
        ' fallback pass below.
        Dim clNombres As New Microsoft.VisualBasic.Collection

        Try
            'La ultim línea es siempre la numeración de pais, no la cogemos
            i = arrOCRLimp.GetUpperBound(0) - 1
            ' Starts one above the last element and stops before index 0, so with six lines (upper
            ' bound 5) indices 4, 3, 2 and 1 are examined.
            Do While i > 0

                strTmp = Trim(arrOCRLimp(i))

                'asigancion de letras
                If String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) Then
                    ' The second surname is taken first because the later given-name and
                    ' dictionary first-surname rules require it to be set; it must be all
                    ' uppercase, letters only and not made only of consonants.
                    If strTmp.ToUpper = strTmp Then
                        If EsCadenaSoloLetras(strTmp) Then
                            If Not EsCadenaSoloLetrasConsonantes(strTmp) Then
                                _DNI.NombreApellidoSegundoBis = strTmp
                                asignado = True

                                ' On success the line above is tried as first surname. If it
                                ' passes, i stays there and the end-of-loop decrement skips that
                                ' line; otherwise i += 1 undoes the step so the line is examined
                                ' normally next iteration.
                                i -= 1
                                If i >= 0 Then
                                    If arrOCRLimp(i).ToUpper = arrOCRLimp(i) Then
                                        If EsCadenaSoloLetras(arrOCRLimp(i)) Then
                                            If Not EsCadenaSoloLetrasConsonantes(arrOCRLimp(i)) Then

                                                _DNI.NombreApellidoPrimeroBis = arrOCRLimp(i)

                                            Else
                                                i += 1
                                            End If
                                        Else
                                            i += 1
                                        End If
                                    Else
                                        i += 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                If asignado = False Then
                    If String.IsNullOrEmpty(_DNI.NombrePropioBis) Then

                        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) Then

                            ' The given name is recognised by mixed case, unlike the all-uppercase
                            ' surnames, and needs at least four characters.
                            If strTmp.Length >= 4 Then
                                If strTmp.ToUpper <> strTmp Then
                                    If Not EsCadenaSoloLetrasConsonantes(strTmp.ToUpper) Then

                                        _DNI.NombrePropioBis = strTmp
                                        asignado = True
                                    End If
                                End If

                            End If

                        End If

                    End If
                End If

                ' Document number: more than five characters that are numeric once spaces are
                ' removed, e.g. "12 345 678" becomes "12345678".
                If (asignado = False) AndAlso String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) AndAlso IsNumeric(strTmp.Replace(" ", "")) And strTmp.Length > 5 Then

                    _DNI.NumerDocumentoCaraA = strTmp
                    asignado = True

                End If

                If asignado = False Then
                    If String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) Then


                        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) Then

                            If strTmp.Length >= 3 Then
                                If strTmp.ToUpper = strTmp Then
                                    If Not EsCadenaSoloLetrasConsonantes(strTmp.ToUpper) Then

                                        ' Fallback for a first surname not found next to the
                                        ' second one: uppercase text whose space-free form is a
                                        ' known surname key.
                                        If Diccionarios.Apellidos.ExisteClave(strTmp.Replace(" ", "")) Then
                                            _DNI.NombreApellidoPrimeroBis = strTmp
                                            asignado = True
                                        End If

                                    End If
                                End If
                            End If

                        End If

                    End If
                End If

                ' Unmatched text of three or more characters is kept for the second pass; shorter
                ' fragments are dropped.
                If (asignado = False) And (strTmp.Length >= 3) Then

                    clNombres.Add(strTmp)

                End If

                ' Reset so each line competes for the fields independently.
                asignado = False

                i -= 1
            Loop

            ' Second pass: each leftover is corrected with ArreglarPosibleLetras and accepted only
            ' if it is mixed case, letters only and not all consonants. It fills the given name
            ' while that is empty, otherwise the first surname.
            For Each strTmp In clNombres

                If String.IsNullOrEmpty(_DNI.NombrePropioBis) Then
                    If strTmp.Length >= 4 Then
                        strTmp = ArreglarPosibleLetras(strTmp)

                        If asignado = False Then
                            If String.IsNullOrEmpty(_DNI.NombrePropioBis) Then
                                If strTmp.Length >= 3 Then
                                    If strTmp.ToUpper <> strTmp Then
                                        If EsCadenaSoloLetras(strTmp) Then
                                            If Not EsCadenaSoloLetrasConsonantes(strTmp) Then

                                                _DNI.NombrePropioBis = strTmp
                                                asignado = True

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If

                If asignado = False Then
                    If String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) Then
                        If strTmp.Length >= 4 Then

                            strTmp = ArreglarPosibleLetras(strTmp)

                            If asignado = False Then
                                If String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) Then
                                    If strTmp.Length >= 3 Then
                                        If strTmp.ToUpper <> strTmp Then
                                            If EsCadenaSoloLetras(strTmp) Then
                                                If Not EsCadenaSoloLetrasConsonantes(strTmp) Then

                                                    _DNI.NombreApellidoPrimeroBis = strTmp
                                                    asignado = True

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If

                asignado = False
            Next

            ' Final normalisation through ArreglarNombresyApellidosCaraA on the uppercased values.
            ' It runs inside the Try, so an exception here leaves the fields as they were set
            ' above.
            _DNI.NombrePropioBis = ArreglarNombresyApellidosCaraA(_DNI.NombrePropioBis.ToUpper)
            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoPrimeroBis.ToUpper)
            _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoSegundoBis.ToUpper)

        Catch ex As Exception

        End Try
        Return res
    End Function

    Public Function ObtenerDatos_DniAntiguoB(arrOCRLimp As String()) As Resultado
        Dim res As New Resultado
        Dim strTmp As String = ""
        res.Codigo = EResultado.Correcto

        Dim i As Integer = 0

        Try

            If arrOCRLimp Is Nothing Then
                Return res
            End If

            ' Scans from the last line down to index 1 and stops at the first line containing
            ' "SEX", which is the one nearest the bottom.
            i = arrOCRLimp.GetUpperBound(0)
            Do While i > 0

                strTmp = Trim(arrOCRLimp(i))

                If strTmp.IndexOf("SEX") >= 0 Then
                    ' For "SEXO M ESP" (length 10), removing spaces gives "SEXOMESP", and the
                    ' fifth character "M" is taken. For "SEXO M" (length 6), the last space-free
                    ' character "M" is taken instead.
                    If strTmp.Length > 6 Then

                        _DNI.SexoCaraB = Right(Left(strTmp.Replace(" ", ""), 5), 1)

                    Else

                        _DNI.SexoCaraB = Right(strTmp.Replace(" ", ""), 1)

                    End If

                    Exit Do
                End If

                i -= 1
            Loop

        Catch ex As Exception

        End Try
        Return res
    End Function

End Class
