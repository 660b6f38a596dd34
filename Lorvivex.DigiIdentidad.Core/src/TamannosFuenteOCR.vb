''' <summary>
''' Sets the OCR character-size limits that later steps read from the three Friend fields: a minimum
''' character size for general text, a separate minimum for the address block, and a maximum
''' character height. ObtenerTamannoFuenteOCR picks a private routine by document type and card
''' side, while the two public SoloDatos routines are called directly. Every routine branches on the
''' shared ModProcesarDocumentos.glImagenA_DPIOriginales, and some also on dAnchoCentimetros and
''' glProcesarArchivosdeMovil, so those must be set before any call. A branch changes only the
''' fields it assigns; the others keep their earlier value, starting from the declared defaults, so
''' results on one instance depend on call order.
''' </summary>
Class TamannosFuenteOCR

    ''' <summary>
    ''' Alto minimo de caracter en pixels para un DPI de 200
    ''' </summary>

    Friend intMinAnchoFuenteOCR As Integer = 18

    ''' <summary>
    ''' Alto minimo de caracter en pixels para un DPI de 200
    ''' </summary>

    Friend intMinAnchoFuenteOCRDireccion As Integer = 16

    ''' <summary>
    ''' Alto máximo de caracter en pixels para un DPI de 200
    ''' </summary>

    Friend intMaxAltoFuenteOCR As Integer = 45

    ''' <summary>
    ''' Proceder por tipo de documento
    ''' </summary>
    ''' <param name="tipoDoc">Tipo de documento</param>
    ''' <returns>Retorna un valor booleano true? si todo ha ido bien. false en caso de error.</returns>
    ''' <remarks></remarks>
    Public Function ObtenerTamannoFuenteOCR(ByVal tipoDoc As ntnTipoDocumento, ByVal EsCaraB As Boolean) As Boolean
        ' Nothing here ever sets isOK to False, so the result is True for every input, including
        ' types that have no case below.
        Dim isOK As Boolean = True
        ' Types without a case, eDNI30 among them, leave all three fields exactly as they were.
        Select Case tipoDoc
            Case ntnTipoDocumento.DNI

                ' EsCaraB True selects the back-side limits, False the front-side ones.
                If (EsCaraB = True) Then
                    TamannosOCR_DNI_CaraB()
                Else
                    TamannosOcr_DNI_CaraA()
                End If
            Case ntnTipoDocumento.eDNI

                If (EsCaraB = True) Then
                    TamannosOCR_eDNI_CaraB()
                Else
                    TamannosOcr_eDNI_CaraA()
                End If

            Case ntnTipoDocumento.Extranjero

                ' Case Is tests run top to bottom, so each branch covers a band up to its bound:
                ' 150 DPI fails < 95 and < 100, then matches < 200, giving minimum 10 and maximum
                ' 45.
                Select Case ModProcesarDocumentos.glImagenA_DPIOriginales

                    ' Below 95 DPI both limits become zero, and intMinAnchoFuenteOCRDireccion
                    ' keeps its previous value.
                    Case Is < 95
                        ' La imagen de baja calidad. Omitimos los caracteres
                        Me.intMinAnchoFuenteOCR = 0
                        Me.intMaxAltoFuenteOCR = 0

                    Case Is < 100
                        Me.intMinAnchoFuenteOCR = 6
                        Me.intMaxAltoFuenteOCR = 45

                    Case Is < 200
                        Me.intMinAnchoFuenteOCR = 10
                        Me.intMaxAltoFuenteOCR = 45

                    Case Is < 300
                        Me.intMinAnchoFuenteOCR = 12
                        Me.intMaxAltoFuenteOCR = 48

                    Case Else
                        Me.intMinAnchoFuenteOCR = 14
                        Me.intMaxAltoFuenteOCR = 48

                End Select
        End Select


        Return isOK
    End Function

    ''' <summary>
    ''' Sets the back-side DNI limits. Only under 95 DPI does the physical width matter: above 15 cm
    ''' the minimum is 35 and the maximum 0, otherwise 22 and 55.
    ''' </summary>
    Private Sub TamannosOCR_DNI_CaraB()

        Select Case ModProcesarDocumentos.glImagenA_DPIOriginales

            Case Is < 95

                If dAnchoCentimetros > 15 Then
                    intMinAnchoFuenteOCR = 35
                    intMaxAltoFuenteOCR = 0
                Else
                    intMinAnchoFuenteOCR = 22
                    intMaxAltoFuenteOCR = 55
                End If


            Case Is < 100

                intMinAnchoFuenteOCR = 20
                intMaxAltoFuenteOCR = 55
            Case Is < 200

                intMinAnchoFuenteOCR = 18
                intMaxAltoFuenteOCR = 50

            Case Is < 300
                ' From 200 to 299 DPI the mobile flag changes only the maximum height, 55 for
                ' mobile files against 45 otherwise; the minimum stays 18.
                If ModProcesarDocumentos.glProcesarArchivosdeMovil Then

                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 55
                Else
                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 45
                End If

            Case Else
                intMinAnchoFuenteOCR = 18
                intMaxAltoFuenteOCR = 45

        End Select

    End Sub

    ''' <summary>
    ''' Sets the front-side DNI limits. The minimum falls as resolution rises, from 35 or 22 below
    ''' 95 DPI down to 18 from 200 DPI. The maximum settles at 34 from 200 DPI.
    ''' </summary>
    Private Sub TamannosOcr_DNI_CaraA()

        Select Case ModProcesarDocumentos.glImagenA_DPIOriginales

            Case Is < 95

                If dAnchoCentimetros > 15 Then
                    intMinAnchoFuenteOCR = 35
                    intMaxAltoFuenteOCR = 100
                Else
                    intMinAnchoFuenteOCR = 22
                    intMaxAltoFuenteOCR = 55
                End If
            Case Is < 100

                intMinAnchoFuenteOCR = 22
                intMaxAltoFuenteOCR = 55
            Case Is < 200

                intMinAnchoFuenteOCR = 20
                intMaxAltoFuenteOCR = 45

            Case Is < 300
                ' Both branches assign 18 and 34, so the mobile flag makes no difference in this
                ' band.
                If ModProcesarDocumentos.glProcesarArchivosdeMovil Then

                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 34
                Else
                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 34
                End If

            Case Else
                intMinAnchoFuenteOCR = 18
                intMaxAltoFuenteOCR = 34

        End Select

    End Sub
    ''' <summary>
    ''' Unlike the other routines, the lowest band is &lt; 100 with no separate &lt; 95 band. An 80
    ''' DPI image wider than 15 cm therefore gets minimum 45 and maximum 200.
    ''' </summary>
    Private Sub TamannosOCR_eDNI_CaraB()

        Select Case ModProcesarDocumentos.glImagenA_DPIOriginales

            Case Is < 100

                If dAnchoCentimetros > 15 Then
                    intMinAnchoFuenteOCR = 45
                    intMaxAltoFuenteOCR = 200
                Else
                    intMinAnchoFuenteOCR = 22
                    intMaxAltoFuenteOCR = 55
                End If


            Case Is < 200

                intMinAnchoFuenteOCR = 30
                intMaxAltoFuenteOCR = 100

            Case Is < 300
                If ModProcesarDocumentos.glProcesarArchivosdeMovil Then

                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 50
                Else
                    intMinAnchoFuenteOCR = 16
                    intMaxAltoFuenteOCR = 45
                End If

            Case Else

                If ModProcesarDocumentos.glProcesarArchivosdeMovil Then

                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 55
                Else
                    intMinAnchoFuenteOCR = 16
                    intMaxAltoFuenteOCR = 45
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Also sets the address minimum, which in every branch here is two pixels below the general
    ''' minimum. Example: 150 DPI gives 20 general, 18 address, 45 maximum.
    ''' </summary>
    Public Sub TamannosOCR_eDNI_CaraB_SoloDatos()

        Select Case ModProcesarDocumentos.glImagenA_DPIOriginales

            Case Is < 95

                If dAnchoCentimetros > 15 Then
                    intMinAnchoFuenteOCR = 45
                    intMaxAltoFuenteOCR = 200
                    intMinAnchoFuenteOCRDireccion = 43
                Else
                    intMinAnchoFuenteOCR = 22
                    intMinAnchoFuenteOCRDireccion = 20
                    intMaxAltoFuenteOCR = 55
                End If

            Case Is < 100

                intMinAnchoFuenteOCR = 22
                intMaxAltoFuenteOCR = 55
                intMinAnchoFuenteOCRDireccion = 20


            Case Is < 200

                intMinAnchoFuenteOCR = 20
                intMaxAltoFuenteOCR = 45
                intMinAnchoFuenteOCRDireccion = 18

            Case Is < 300

                If ModProcesarDocumentos.glProcesarArchivosdeMovil Then
                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 55

                Else
                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 34
                End If
                ' Assigned after the If, so the address minimum is 16 for both mobile and
                ' non-mobile files.
                intMinAnchoFuenteOCRDireccion = 16


            Case Else
                intMinAnchoFuenteOCR = 18
                intMinAnchoFuenteOCRDireccion = 16
                intMaxAltoFuenteOCR = 34

        End Select

    End Sub
    ''' <summary>
    ''' Matches TamannosOCR_eDNI_CaraB_SoloDatos below 200 DPI. From 200 DPI the maximum is always
    ''' 34, and the mobile flag picks a general minimum of 18 or 16.
    ''' </summary>
    Public Sub TamannosOCR_eDNI30_CaraB_SoloDatos()

        Select Case ModProcesarDocumentos.glImagenA_DPIOriginales

            Case Is < 95

                If dAnchoCentimetros > 15 Then
                    intMinAnchoFuenteOCR = 45
                    intMaxAltoFuenteOCR = 200
                    intMinAnchoFuenteOCRDireccion = 43
                Else
                    intMinAnchoFuenteOCR = 22
                    intMinAnchoFuenteOCRDireccion = 20
                    intMaxAltoFuenteOCR = 55
                End If

            Case Is < 100

                intMinAnchoFuenteOCR = 22
                intMaxAltoFuenteOCR = 55
                intMinAnchoFuenteOCRDireccion = 20


            Case Is < 200

                intMinAnchoFuenteOCR = 20
                intMaxAltoFuenteOCR = 45
                intMinAnchoFuenteOCRDireccion = 18

            Case Is < 300

                If ModProcesarDocumentos.glProcesarArchivosdeMovil Then
                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 34
                    ' In the 200–299 band the address minimum equals the general minimum (18 for
                    ' mobile, 16 otherwise), instead of being two pixels lower.
                    intMinAnchoFuenteOCRDireccion = 18

                Else
                    intMinAnchoFuenteOCR = 16
                    intMaxAltoFuenteOCR = 34
                    intMinAnchoFuenteOCRDireccion = 16
                End If
            Case Else
                If ModProcesarDocumentos.glProcesarArchivosdeMovil Then
                    intMinAnchoFuenteOCR = 18
                    intMaxAltoFuenteOCR = 34
                Else
                    intMinAnchoFuenteOCR = 16
                    intMaxAltoFuenteOCR = 34
                End If

                ' Above 300 DPI the address minimum is 16 whatever the mobile flag, so mobile
                ' files get 18 general and 16 address.
                intMinAnchoFuenteOCRDireccion = 16

        End Select

    End Sub
    ''' <summary>
    ''' Front-side eDNI limits. They differ from the DNI front in two places: the wide under-95 DPI
    ''' case has maximum 200 instead of 100, and from 300 DPI the maximum is 38 instead of 34.
    ''' </summary>
    Private Sub TamannosOcr_eDNI_CaraA()

        Select Case ModProcesarDocumentos.glImagenA_DPIOriginales

            Case Is < 95

                If dAnchoCentimetros > 15 Then
                    intMinAnchoFuenteOCR = 35
                    intMaxAltoFuenteOCR = 200
                Else
                    intMinAnchoFuenteOCR = 22
                    intMaxAltoFuenteOCR = 55
                End If

            Case Is < 100

                intMinAnchoFuenteOCR = 22
                intMaxAltoFuenteOCR = 55


            Case Is < 200

                intMinAnchoFuenteOCR = 20
                intMaxAltoFuenteOCR = 45

            Case Is < 300

                intMinAnchoFuenteOCR = 18
                intMaxAltoFuenteOCR = 34


            Case Else
                intMinAnchoFuenteOCR = 18
                intMaxAltoFuenteOCR = 38

        End Select

    End Sub


End Class
