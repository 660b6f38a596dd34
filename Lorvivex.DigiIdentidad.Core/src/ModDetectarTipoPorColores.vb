' Works out which identity document a scan shows from the colour histograms of its face images.
' DetectarTipoDocumento classifies each image with DetectarTipoCarasDocumento, reconciles the two
' results, turns the chosen face into a document type with TipoDocumentoPorCara, and writes the
' type, front face and back face into the caller's record. When one face is unreadable, or the two
' faces do not form one document, the other face is derived from the known one through
' GetCaraContrariaMismoDoc. Cara_A_PorTipoDocumento and Cara_B_PorTipoDocumento map the other way,
' from a document type to the generic front or back face stored for it.
Imports Lorvivex.DigiIdentidad.DeteccionTipos
Imports Lorvivex.DigiIdentidad.Core.ModDetectarTipoDocumento
Imports Lorvivex.DigiIdentidad.Core.ModFuncionesCadenas
Imports Lorvivex.DigiIdentidad.Core.ModFuncionesFechas

Module ModDetectarTipoPorColores

    ''' <summary>
    ''' Returns True once the record has been filled in and False if any step throws.
    ''' ResDocIdentidad is written only after all detection and reconciliation have finished, so an
    ''' exception during detection leaves the caller's record with its previous values.
    ''' </summary>
    Public Function DetectarTipoDocumento(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageOrigenA As Integer, ByVal ImageOrigenB As Integer) As Boolean
        'Funcion que devuelve el tipo de documento identidad a partir de las imagenes
        Dim tipoDocumento As ntnTipoDocumento
        ' Starting values: if no branch below assigns a type, the record gets Desconocido while
        ' still returning True.
        tipoDocumento = ntnTipoDocumento.Desconocido
        DetectarTipoDocumento = False
        Try
            Dim tipoCaraA As ntnTipoCarasDocumento
            Dim tipoCaraB As ntnTipoCarasDocumento

            tipoCaraA = ntnTipoCarasDocumento.Desconocido
            tipoCaraB = ntnTipoCarasDocumento.Desconocido
            ' Face A is always classified. A failure inside the detector comes back as Desconocido
            ' rather than as an exception.
            tipoCaraA = DetectarTipoCarasDocumento(ImageOrigenA)
            ' Image B is classified only when its value is greater than zero. With 0 or a negative
            ' value, face B stays Desconocido and the type comes from face A alone through the
            ' final Else.
            If Not IsNothing(ImageOrigenB) AndAlso ImageOrigenB > 0 Then
                tipoCaraB = DetectarTipoCarasDocumento(ImageOrigenB)

                ' With both faces unreadable, nothing can be derived from either, so the type
                ' stays Desconocido.
                If tipoCaraA = ntnTipoCarasDocumento.Desconocido AndAlso tipoCaraB = ntnTipoCarasDocumento.Desconocido Then
                    tipoDocumento = ntnTipoDocumento.Desconocido
                ElseIf SonCarasMismoDocumento(tipoCaraA, tipoCaraB) Then
                    'Si las dos caras pertenecen al mismo documento
                    tipoDocumento = TipoDocumentoPorCara(tipoCaraA)
                Else
                    ' This block runs only when SonCarasMismoDocumento rejected the pair. An
                    ' unknown face A is replaced with the face that GetCaraContrariaMismoDoc
                    ' returns for B, and the type is then read from that replacement.
                    If tipoCaraA = ntnTipoCarasDocumento.Desconocido Then
                        tipoCaraA = GetCaraContrariaMismoDoc(tipoCaraB)
                        tipoDocumento = TipoDocumentoPorCara(tipoCaraA)
                    ElseIf tipoCaraB = ntnTipoCarasDocumento.Desconocido Then
                        ' Here the type is taken from A, which is known, so the derived B does not
                        ' affect it. For example, A = eDNICaraA with B unknown gives type eDNI
                        ' whatever B becomes.
                        tipoCaraB = GetCaraContrariaMismoDoc(tipoCaraA)
                        tipoDocumento = TipoDocumentoPorCara(tipoCaraA)
                    ElseIf tipoCaraA = tipoCaraB Then
                        tipoCaraB = GetCaraContrariaMismoDoc(tipoCaraA)
                        tipoDocumento = TipoDocumentoPorCara(tipoCaraA)
                    End If
                End If
            Else
                tipoDocumento = TipoDocumentoPorCara(tipoCaraA)
            End If

            ' The record gets the possibly rebuilt faces, not only the raw detector output.
            ResDocIdentidad.TipoDeDocumento = tipoDocumento
            ResDocIdentidad.TipoDeDocumentoAnverso = tipoCaraA
            ResDocIdentidad.TipoDeDocumentoReverso = tipoCaraB
            DetectarTipoDocumento = True
            ' Leaves before the Return False below, which would otherwise overwrite the success
            ' value.
            Exit Function
        Catch ex As Exception

        End Try
        Return False
    End Function

    Public Function DetectarTipoCarasDocumento(ByVal ImageOrigen As Integer) As ntnTipoCarasDocumento

        ' Default result, kept when the detector cannot be built or its histogram detection
        ' throws, because the exception is swallowed.
        DetectarTipoCarasDocumento = ntnTipoCarasDocumento.Desconocido

        Try
            Dim ObjDetectarPorColores As DetectarPorColores
            ObjDetectarPorColores = New DetectarPorColores(ImageOrigen)
            DetectarTipoCarasDocumento = ObjDetectarPorColores.DetectarPorHistograma

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Both faces of a document give the same type; for example, DNIAntiguoCaraB gives DNIAntiguo.
    ''' Several specific variants are folded into broader types, so the type alone cannot tell the
    ''' variant apart.
    ''' </summary>
    Public Function TipoDocumentoPorCara(ByVal tipoCara As ntnTipoCarasDocumento) As ntnTipoDocumento

        ' Stays as the result for every face not listed below, including Desconocido itself.
        TipoDocumentoPorCara = ntnTipoDocumento.Desconocido

        Select Case tipoCara

            Case ntnTipoCarasDocumento.eDNICaraA, ntnTipoCarasDocumento.eDNICaraB

                TipoDocumentoPorCara = ntnTipoDocumento.eDNI

            Case ntnTipoCarasDocumento.PermisoResidenciaCaraA, ntnTipoCarasDocumento.PermisoResidenciaCaraB

                TipoDocumentoPorCara = ntnTipoDocumento.PermisoResidencia

            Case ntnTipoCarasDocumento.PermisoConducirA, ntnTipoCarasDocumento.permisoConducirB

                TipoDocumentoPorCara = ntnTipoDocumento.PermisoConducir


            Case ntnTipoCarasDocumento.DNICaraA, ntnTipoCarasDocumento.DNICaraB

                TipoDocumentoPorCara = ntnTipoDocumento.DNI

            Case ntnTipoCarasDocumento.NIECaraA, ntnTipoCarasDocumento.NIECaraB

                TipoDocumentoPorCara = ntnTipoDocumento.NIE

            Case ntnTipoCarasDocumento.NIEAntiguoCaraA, ntnTipoCarasDocumento.NIEAntiguoCaraB

                TipoDocumentoPorCara = ntnTipoDocumento.NIEAntiguo

            Case ntnTipoCarasDocumento.DNIAntiguoCaraA, ntnTipoCarasDocumento.DNIAntiguoCaraB

                TipoDocumentoPorCara = ntnTipoDocumento.DNIAntiguo

                '********************************************************************************************
                'Tipos extranjeros con caras sin datos de identidad
                '********************************************************************************************

            Case ntnTipoCarasDocumento.IDAlemaniaCaraA, ntnTipoCarasDocumento.IDAlemaniaCaraB
                ' Every foreign identity card and foreign residence permit listed in this run of
                ' cases becomes the single Extranjero type. The country is therefore not carried
                ' in the document type, only in the face value.
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDAustriaCaraA, ntnTipoCarasDocumento.IDAustriaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDBelgicaCaraA, ntnTipoCarasDocumento.IDBelgicaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDBelgicaMenoresCaraA, ntnTipoCarasDocumento.IDBelgicaMenoresCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDBulgariaCaraA, ntnTipoCarasDocumento.IDBulgariaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDChequiaCaraA, ntnTipoCarasDocumento.IDChequiaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDEslovaquiaCaraA, ntnTipoCarasDocumento.IDEslovaquiaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDEsloveniaCaraA, ntnTipoCarasDocumento.IDEsloveniaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDEstoniaCaraA, ntnTipoCarasDocumento.IDEstoniaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDFinlandiaCaraA, ntnTipoCarasDocumento.IDFinlandiaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDFranciaCaraA, ntnTipoCarasDocumento.IDFranciaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDLituaniaCaraA, ntnTipoCarasDocumento.IDLituaniaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDLuxemburgoCaraA, ntnTipoCarasDocumento.IDLuxemburgoCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDMaltaCaraA, ntnTipoCarasDocumento.IDMaltaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDPaisesBajosCaraA, ntnTipoCarasDocumento.IDPaisesBajosCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDPaisesBajosModelo011CaraA, ntnTipoCarasDocumento.IDPaisesBajosModelo011CaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDPoloniaCaraA, ntnTipoCarasDocumento.IDPoloniaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDPortugalCaraA, ntnTipoCarasDocumento.IDPortugalCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDRumaniaCaraA, ntnTipoCarasDocumento.IDRumaniaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDSueciaCaraA, ntnTipoCarasDocumento.IDSueciaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDSuizaCaraA, ntnTipoCarasDocumento.IDSuizaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA, ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDPaisesBajosAntiguoCaraA, ntnTipoCarasDocumento.IDPaisesBajosAntiguoCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDColombiaCaraA, ntnTipoCarasDocumento.IDColombiaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.PermisoResidenciaItaliaCaraA, ntnTipoCarasDocumento.PermisoResidenciaItaliaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.PermisoResidenciaLituaniaCaraA, ntnTipoCarasDocumento.PermisoResidenciaLituaniaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDBulgariaAntiguoCaraA, ntnTipoCarasDocumento.IDBulgariaAntiguoCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero

                '----------------------------------------------------------------------
            Case ntnTipoCarasDocumento.NIEEstudianteCaraA, ntnTipoCarasDocumento.NIEEstudianteCaraB
                ' Student NIE faces are reported as plain NIE, and IR residence permit faces as
                ' plain PermisoResidencia, so callers cannot tell them apart from the standard
                ' documents by type.
                TipoDocumentoPorCara = ntnTipoDocumento.NIE
            Case ntnTipoCarasDocumento.PermisoResidenciaIRCaraA, ntnTipoCarasDocumento.PermisoResidenciaIRCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.PermisoResidencia

                ' ----------- Caras de Nuevo eDNI30 ----------------
            Case ntnTipoCarasDocumento.eDNI30CaraA, ntnTipoCarasDocumento.eDNI30CaraB
                ' eDNI30 faces have their own document type, separate from eDNI, so the two
                ' formats can be handled differently downstream.
                TipoDocumentoPorCara = ntnTipoDocumento.eDNI30

            Case ntnTipoCarasDocumento.IDLetoniaCaraA, ntnTipoCarasDocumento.IDLetoniaCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDLituaniaAntiguoCaraA, ntnTipoCarasDocumento.IDLituaniaAntiguoCaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero
            Case ntnTipoCarasDocumento.IDPolonia2015CaraA, ntnTipoCarasDocumento.IDPolonia2015CaraB
                TipoDocumentoPorCara = ntnTipoDocumento.Extranjero


            Case Else

                ' Unlisted faces end here. The function result keeps the Desconocido set at the
                ' start, because tipoCara is a by-value parameter and this assignment changes only
                ' the local copy.
                tipoCara = ntnTipoCarasDocumento.Desconocido
                '----------------------------------------------------------------------
        End Select

    End Function

    ''' <summary>
    ''' Returns one front face per document type. Foreign documents get the generic ExtranjeroA
    ''' rather than a country face. ExtranjeroA is not among the faces TipoDocumentoPorCara lists,
    ''' so passing it back there yields Desconocido, not Extranjero.
    ''' </summary>
    Public Function Cara_A_PorTipoDocumento(ByVal tipoDocumento As ntnTipoDocumento) As ntnTipoCarasDocumento

        ' Returned for unmapped types and when the Select throws, since the Catch leaves the value
        ' untouched.
        Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.Desconocido

        Try
            Select Case tipoDocumento

                Case ntnTipoDocumento.eDNI

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.eDNICaraA

                Case ntnTipoDocumento.PermisoResidencia

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.PermisoResidenciaCaraA

                Case ntnTipoDocumento.PermisoConducir

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.PermisoConducirA

                Case ntnTipoDocumento.DNI

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.DNICaraA

                Case ntnTipoDocumento.NIE

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.NIECaraA

                Case ntnTipoDocumento.NIEAntiguo

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.NIEAntiguoCaraA

                Case ntnTipoDocumento.DNIAntiguo

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.DNIAntiguoCaraA

                Case ntnTipoDocumento.Extranjero

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.ExtranjeroA

                Case ntnTipoDocumento.eDNI30

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.eDNI30CaraA

                ' Covers Desconocido and every document type without a front face of its own, for
                ' example the broader types with no entry above.
                Case Else

                    Cara_A_PorTipoDocumento = ntnTipoCarasDocumento.Desconocido

            End Select
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Mirror of Cara_A_PorTipoDocumento for the back face. When a document type is added, this
    ''' function, the front-face one and TipoDocumentoPorCara need matching cases, or the new type
    ''' falls through to Desconocido.
    ''' </summary>
    Public Function Cara_B_PorTipoDocumento(ByVal tipoDocumento As ntnTipoDocumento) As ntnTipoCarasDocumento

        Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.Desconocido

        Try
            Select Case tipoDocumento

                Case ntnTipoDocumento.eDNI

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.eDNICaraB

                Case ntnTipoDocumento.PermisoResidencia

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.PermisoResidenciaCaraB

                Case ntnTipoDocumento.PermisoConducir

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.permisoConducirB

                Case ntnTipoDocumento.DNI

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.DNICaraB

                Case ntnTipoDocumento.NIE

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.NIECaraB

                Case ntnTipoDocumento.NIEAntiguo

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.NIEAntiguoCaraB

                Case ntnTipoDocumento.DNIAntiguo

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.DNIAntiguoCaraB

                Case ntnTipoDocumento.Extranjero

                    ' As with the front face, foreign documents get the generic ExtranjeroB, not
                    ' the back face of a specific country.
                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.ExtranjeroB

                Case ntnTipoDocumento.eDNI30

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.eDNI30CaraB

                Case Else

                    Cara_B_PorTipoDocumento = ntnTipoCarasDocumento.Desconocido

            End Select
        Catch ex As Exception
        End Try

    End Function

End Module
