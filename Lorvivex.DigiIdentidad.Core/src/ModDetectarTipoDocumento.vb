' Classifies scanned identity-document images, first by physical size in centimetres and then by
' matching each face against stored templates. The size helpers take inch dimensions from the
' shared imaging object and multiply them by 2.54. DetectarTipoPorTamaño_IDImagen puts the longer
' side first and hands width and height to DetectarTipoPorTamaño, which also reads the shared
' glImagenA_DPIOriginales value. All pattern detection goes through the one oDeteccionTipos
' instance. DetectarTipoPatron classifies face A, then optional face B, maps each result through
' TipoCaraDocumento and, when the faces do not pair, re-tests 180-degree-flipped clones through
' VoltearyDetectarTipoPatron. Pairing relies on the numeric layout of the face enumeration: the A
' and B faces of a document are adjacent values, and parity decides which is B (EsCaraB,
' GetCaraContrariaMismoDoc, SonCarasMismoDocumento).
Imports Lorvivex.DigiIdentidad.DeteccionTipos
Imports Lorvivex.DigiIdentidad.Core.Configuracion

Module ModDetectarTipoDocumento

    Public Const C_PULGADAXMETRO As Double = 39.37
    ''' <summary>
    ''' Centimetres per inch. Every inch value read from the imaging object is multiplied by this,
    ''' e.g. 3.37 in × 2.54 = 8.5598 cm.
    ''' </summary>
    Public Const C_CMXPULGADA As Double = 2.54
    ''' <summary>
    ''' Width and height bounds in centimetres for a card-sized DNI. In this module only
    ''' C_MIN_ANCHO_DNI, C_MAX_ALTO_DNI and C_MAX_ANCHO_DNI are read, by DetectarTipoPorTamaño and
    ''' EsTamannoMasGrandeDocTarjetaDNI.
    ''' </summary>
    Public Const C_MIN_ANCHO_DNI As Single = 7.2
    Public Const C_MAX_ANCHO_DNI As Single = 8.6
    Public Const C_MIN_ALTO_DNI As Single = 4.2
    Public Const C_MAX_ALTO_DNI As Single = 5.6

    ''' <summary>
    ''' Built once, with the template folder taken from configuration. DetectarTipoPatron and
    ''' VoltearyDetectarTipoPatron both use it, so every face classification in this module runs
    ''' against the same loaded pattern set.
    ''' </summary>
    Private oDeteccionTipos As IDeteccionTipos = New Lorvivex.DigiIdentidad.DeteccionTipos.DeteccionTipos(Configuracion.Configuracion.RutaPatrones())

#Region "Devuelve el ancho del documento... en Cms"
    ''' <summary>
    ''' Reads the width in inches from the imaging object and converts it to centimetres. Any
    ''' exception is caught and yields 0, so callers must read 0 as "no usable width" rather than a
    ''' real size.
    ''' </summary>
    Public Function AnchoenCentimetros(ImageID As Integer) As Double
        Try
            AnchoenCentimetros = oGdPictureImaging.GetWidthInches(ImageID)
            AnchoenCentimetros *= C_CMXPULGADA
        Catch ex As Exception
            AnchoenCentimetros = 0
        End Try
    End Function
#End Region

#Region "DetectarTipoPorTamaño_RutaImagen"
    ''' <summary>
    ''' Loads the file as a new image, classifies it by size and releases the image before returning
    ''' on every path. A load whose status is not OK returns Desconocido at once. If classification
    ''' throws, the assignment never happens and the result is still Desconocido.
    ''' </summary>
    Public Function DetectarTipoPorTamaño_RutaImagen(ByVal strRutaArchivo As String) As ntnTipoDocumento
        Dim TipoDocumento As ntnTipoDocumento = ntnTipoDocumento.Desconocido
        Dim IDimage As Integer = oGdPictureImaging.CreateGdPictureImageFromFile(strRutaArchivo)

        Try
            ' The status is checked right after the load so that it reflects that call. On failure
            ' the handle is released here, and the early Return skips the release further down, so
            ' the handle is freed once.
            If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
                oGdPictureImaging.ReleaseGdPictureImage(IDimage)
                Return TipoDocumento
            End If

            ' Size classification can itself run pattern detection on the shared face images (see
            ' DetectarTipoPorTamaño_IDImagen), so this call may touch more than the file loaded
            ' above.
            TipoDocumento = DetectarTipoPorTamaño_IDImagen(IDimage)
        Catch ex As Exception
        End Try

        'liberamos la imagen 
        oGdPictureImaging.ReleaseGdPictureImage(IDimage)
        Return TipoDocumento
    End Function
#End Region

#Region "DeterminarTipoDocumentoPorTamaño_ImageID"
    ''' <summary>
    ''' Measures the image in centimetres and returns Desconocido for anything larger than the
    ''' biggest known document. Otherwise it puts the longer side first and classifies by size. A
    ''' Pasaporte result on a small image is re-checked with pattern detection, because that check
    ''' may instead recognise one of three ID-card front faces.
    ''' </summary>
    Public Function DetectarTipoPorTamaño_IDImagen(ImageID As Integer) As ntnTipoDocumento
        Dim Tipodocumento As ntnTipoDocumento = ntnTipoDocumento.Desconocido
        Dim dbAncho As Double = oGdPictureImaging.GetWidthInches(ImageID) * C_CMXPULGADA
        Dim dbAlto As Double = oGdPictureImaging.GetHeightInches(ImageID) * C_CMXPULGADA

        'Precalculo para ver si hay imagenes superiores (lamtaño de DIN-A5 cuatriplicada mas margenes)
        If EsTamannoMasGrandeDocConocido(dbAncho, dbAlto) Then
            ' Oversized scans stop here as Desconocido before the swap below. That order is
            ' harmless because EsTamannoMasGrandeDocConocido accepts both orientations.
            Return Tipodocumento
        End If

        ' Swaps the values so dbAncho is always the longer side, because the ranges in
        ' DetectarTipoPorTamaño assume landscape input. Example: 9.0 × 12.5 becomes 12.5 × 9.0.
        If dbAncho < dbAlto Then
            Dim dbTmp As Double = dbAlto
            dbAlto = dbAncho
            dbAncho = dbTmp
        End If

        ' The result also depends on glImagenA_DPIOriginales, which DetectarTipoPorTamaño reads
        ' itself, so that shared DPI applies whatever image ImageID refers to.
        Tipodocumento = DetectarTipoPorTamaño(dbAncho, dbAlto)
        If Tipodocumento = ntnTipoDocumento.Pasaporte Then
            ' Only passports under 12.4 × 10.3 cm are re-checked. Example: 12.0 × 9.5 goes to
            ' pattern detection, while 13.0 × 9.5 stays Pasaporte without it.
            If dbAncho < 12.4 AndAlso dbAlto < 10.3 Then
                Dim oResul As New Resultado
                Dim oDocumento As New ntnDocumentoIdentidad
                ' Pattern detection runs on the shared ImagenCaraA/ImagenCaraB handles, not on
                ' ImageID. They are copied into locals for the ByRef call and written back
                ' afterwards, so any change DetectarTipoPatron makes to the handles is kept in the
                ' shared values.
                Dim ImagenA As Integer = ImagenCaraA
                Dim ImagenB As Integer = ImagenCaraB
                oResul = DetectarTipoPatron(oDocumento, ImagenA, ImagenB)
                ImagenCaraB = ImagenB
                ImagenCaraA = ImagenA
                ' Pasaporte is kept when detection returns any code greater than Correcto, finds
                ' no document type, or finds a front face other than the French, old German or
                ' Romanian ID face A. Only those three front faces replace it with the detected
                ' document type.
                If oResul.Codigo > EResultado.Correcto OrElse oDocumento.TipoDeDocumento = ntnTipoDocumento.Desconocido OrElse (oDocumento.TipoDeDocumentoAnverso <> ntnTipoCarasDocumento.IDFranciaCaraA AndAlso oDocumento.TipoDeDocumentoAnverso <> ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA AndAlso oDocumento.TipoDeDocumentoAnverso <> ntnTipoCarasDocumento.IDRumaniaCaraA) Then
                    Tipodocumento = ntnTipoDocumento.Pasaporte
                Else
                    Tipodocumento = oDocumento.TipoDeDocumento
                End If
            End If
        End If

        Return Tipodocumento
    End Function
#End Region

#Region "Detectar Tipo en función del tamaño"
    ''' <summary>
    ''' Expects width ≥ height in centimetres, since the caller swaps first. Below 200 DPI, only
    ''' exactly 120 DPI (cheque) and 72 DPI (DNI) can classify anything. From 200 DPI up, the
    ''' ordered ElseIf chain takes the first match, so the cheque windows win over the broad
    ''' passport test. Example at 300 DPI: 17.5 × 8.0 is Cheque even though 17.5 ≥ 11.5 would also
    ''' satisfy Pasaporte.
    ''' </summary>
    Public Function DetectarTipoPorTamaño(pAncho As Double, pAlto As Double) As ntnTipoDocumento
        Dim Tipodocumento As ntnTipoDocumento = ntnTipoDocumento.Desconocido

        ' At low resolution the function returns from inside this block, so none of the later
        ' rules apply, including the final 300 DPI rule. Examples: 72 DPI with 13.5 × 8.0 gives
        ' DNI; 150 DPI gives Desconocido whatever the size.
        If glImagenA_DPIOriginales < 200 Then
            If glImagenA_DPIOriginales = 120 Then
                If pAncho >= 17 AndAlso pAncho <= 18 AndAlso pAlto > (7.05) Then
                    Return ntnTipoDocumento.Cheque
                Else
                    Return ntnTipoDocumento.Desconocido
                End If
            ElseIf glImagenA_DPIOriginales = 72 Then
                If pAncho >= 12.8 AndAlso pAncho <= 14.5 AndAlso pAlto > 7.05 AndAlso pAlto < 9.0 Then
                    Return ntnTipoDocumento.DNI
                Else
                    Return ntnTipoDocumento.Desconocido
                End If
            Else
                Return ntnTipoDocumento.Desconocido
            End If
        End If

        ' Being narrower than the 7.2 cm DNI minimum counts as not-an-ID only above 240 DPI. At
        ' 200 to 240 DPI, a 6.5 cm wide scan matches none of the other branches and stays
        ' Desconocido.
        If pAncho < C_MIN_ANCHO_DNI AndAlso glImagenA_DPIOriginales > 240 Then
            Tipodocumento = ntnTipoDocumento.NoEsDocumentodeIdentidad

        ElseIf pAncho > 13.1 AndAlso pAncho <= 14 AndAlso pAlto > 7.5 AndAlso pAlto < 8.8 OrElse
      pAncho >= 17 AndAlso pAncho <= 18.5 AndAlso pAlto > (7.05) AndAlso pAlto < 10 Then
            ' There are two cheque windows: 13.1 < w ≤ 14 with 7.5 < h < 8.8, or 17 ≤ w ≤ 18.5
            ' with 7.05 < h < 10. AndAlso binds tighter than OrElse, so each window is tested as a
            ' whole. Example: 13.5 × 8.0 matches the first window.
            Tipodocumento = ntnTipoDocumento.Cheque

        ElseIf pAncho >= 11.5 OrElse ((glImagenA_DPIOriginales = 240 AndAlso pAncho > 10 AndAlso pAlto > 7.7) OrElse
                                      (pAncho > 10 AndAlso pAlto > 6.96 AndAlso pAncho < 10.2 AndAlso pAlto < 8.5)) Then

            'En poco menos de 240 DPI hay pasaportes sin recortar que una de las dimensiones mediage menos de 10 CMs y su longitud 
            'por debajo de 8 CMs. Además hay que distinguirlo de los DNI
            If pAncho > 10 AndAlso pAlto > 7.2 AndAlso pAncho < 10.2 AndAlso pAlto < 7.5 Then 'no se corresponde ni a un pasaporte ni a a dNI
                ' A narrow 10–10.2 × 7.2–7.5 strip inside the passport branch returns Desconocido
                ' directly, which also skips the final 300 DPI rule. Example: 10.1 × 7.3 enters
                ' through the second alternative and leaves here, while 10.1 × 7.8 stays
                ' Pasaporte.
                Return ntnTipoDocumento.Desconocido
            Else
                ' This branch is reached by any width of at least 11.5 cm not caught as a cheque.
                ' It is also reached by 240 DPI scans wider than 10 and taller than 7.7, and by
                ' 10–10.2 × 6.96–8.5 scans outside the excluded strip. Example: 12 × 9 at 300 DPI
                ' gives Pasaporte.
                Tipodocumento = ntnTipoDocumento.Pasaporte
            End If

        ElseIf pAncho > 10.0 AndAlso pAlto > 7.6 AndAlso pAlto < 10 Then 'tarjetas de 8.8 de ancho y 5.4 de alto
            ' Only widths just over 10 and below 11.5 can get here, because wider ones took the
            ' passport branch. Example: 10.5 × 8.0 at 300 DPI gives DNIAntiguo, while 10.5 × 7.0
            ' matches nothing and stays Desconocido.
            Tipodocumento = ntnTipoDocumento.DNIAntiguo

        End If

        ' Fallback for unclassified slim scans at exactly 300 DPI. A height under 4 cm, e.g. 9 ×
        ' 3.5, is reported as not an identity document instead of unknown.
        If Tipodocumento = ntnTipoDocumento.Desconocido AndAlso pAlto < 4 AndAlso glImagenA_DPIOriginales = 300 Then
            Tipodocumento = ntnTipoDocumento.NoEsDocumentodeIdentidad
        End If

        Return Tipodocumento
    End Function
#End Region

#Region "Detecta si dos caras pertenecen al mismo documento"
    ''' <summary>
    ''' Pairs faces by their numeric enum values. Exactly one Desconocido gives False and two give
    ''' True. Otherwise the faces pair only when their values differ by exactly 1, in either order:
    ''' 10 and 11 pair, 10 and 12 do not. EsCaraB is not consulted, so adjacency alone decides.
    ''' </summary>
    Public Function SonCarasMismoDocumento(TipoCaraA As ntnTipoCarasDocumento, TipoCaraB As ntnTipoCarasDocumento) As Boolean
        Dim AbsFactor As Integer = Math.Abs(TipoCaraA - TipoCaraB)

        If (TipoCaraA = ntnTipoCarasDocumento.Desconocido AndAlso TipoCaraB <> ntnTipoCarasDocumento.Desconocido) OrElse
         (TipoCaraA <> ntnTipoCarasDocumento.Desconocido AndAlso TipoCaraB = ntnTipoCarasDocumento.Desconocido) Then
            Return False
        ElseIf TipoCaraA = ntnTipoCarasDocumento.Desconocido AndAlso TipoCaraB = ntnTipoCarasDocumento.Desconocido Then
            Return True
        Else
            Return AbsFactor = 1
        End If
    End Function

#End Region

    ''' <summary>
    ''' True only when the face passed as A is exactly one above the face passed as B, e.g. A = 11,
    ''' B = 10. The same values in the other order give False, so unlike SonCarasMismoDocumento this
    ''' test depends on argument order.
    ''' </summary>
    Public Function CarasAlternadas(TipoCaraA As ntnTipoCarasDocumento, TipoCaraB As ntnTipoCarasDocumento) As Boolean
        Return TipoCaraA - TipoCaraB = 1
    End Function

#Region "Detecta si es la cara B de cualquier documento"
    ''' <summary>
    ''' Parity rule for B faces, split at value 130. Above 130 (driving licences, per the inline
    ''' note) B faces are even; at or below 130 they are odd. Examples: 7 → True, 8 → False, 131 →
    ''' False, 132 → True; 130 itself uses the odd rule and gives False.
    ''' </summary>
    Public Function EsCaraB(TipoCara As ntnTipoCarasDocumento) As Boolean

        If TipoCara > 130 Then 'Los permisos de conducir
            Return TipoCara Mod 2 = 0
        Else
            Return TipoCara Mod 2 = 1
        End If

    End Function
#End Region

#Region "Devuelve el teipo de cara del Documento"
    ''' <summary>
    ''' Translates a face value from the detection library's enumeration into this project's face
    ''' enumeration, and sets the matching document family through the ByRef tipoDocumento. Several
    ''' detection values map onto one project face; for example, EstoniaCaraA and
    ''' eResidenciaEstoniaA both give EstoniaResidenciaCaraA. An unmatched value returns Desconocido
    ''' and leaves tipoDocumento unchanged.
    ''' </summary>
    Private Function TipoCaraDocumento(tipoImagen As Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento, ByRef tipoDocumento As ntnTipoDocumento) As ntnTipoCarasDocumento
        ' Select Case runs only the first Case whose value matches. When editing, a Case for a
        ' value that already appears earlier has no effect unless it is placed before that earlier
        ' one.
        Select Case tipoImagen
            ' Electronic DNI faces. DetectarTipoPatron compares against eDNICaraA/eDNICaraB when
            ' it re-checks flipped residence-permit images.
            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNICaraA
                tipoDocumento = ntnTipoDocumento.eDNI
                Return ntnTipoCarasDocumento.eDNICaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNICaraB
                tipoDocumento = ntnTipoDocumento.eDNI
                Return ntnTipoCarasDocumento.eDNICaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.ePermisoResidenciaCaraA
                tipoDocumento = ntnTipoDocumento.PermisoResidencia
                Return ntnTipoCarasDocumento.ePermisoResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.ePermisoResidenciaCaraB
                tipoDocumento = ntnTipoDocumento.PermisoResidencia
                Return ntnTipoCarasDocumento.ePermisoResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNIPermisoConducirCaraA
                tipoDocumento = ntnTipoDocumento.PermisoConducir
                Return ntnTipoCarasDocumento.eDNIPermisoConducirCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNIPermisoConducirCaraB
                tipoDocumento = ntnTipoDocumento.PermisoConducir
                Return ntnTipoCarasDocumento.eDNIPermisoConducirCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.DNICaraA
                tipoDocumento = ntnTipoDocumento.DNI
                Return ntnTipoCarasDocumento.DNICaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.DNICaraB
                tipoDocumento = ntnTipoDocumento.DNI
                Return ntnTipoCarasDocumento.DNICaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NIECaraA
                tipoDocumento = ntnTipoDocumento.NIE
                Return ntnTipoCarasDocumento.NIECaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NIECaraB
                tipoDocumento = ntnTipoDocumento.NIE
                Return ntnTipoCarasDocumento.NIECaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NIEAntiguoCaraA
                tipoDocumento = ntnTipoDocumento.NIEAntiguo
                Return ntnTipoCarasDocumento.NIEAntiguoCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NIEAntiguoCaraB
                tipoDocumento = ntnTipoDocumento.NIEAntiguo
                Return ntnTipoCarasDocumento.NIEAntiguoCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.DNIAntiguoCaraA
                tipoDocumento = ntnTipoDocumento.DNIAntiguo
                Return ntnTipoCarasDocumento.DNIAntiguoCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.DNIAntiguoCaraB
                tipoDocumento = ntnTipoDocumento.DNIAntiguo
                Return ntnTipoCarasDocumento.DNIAntiguoCaraB

            ' Foreign residence cards start here. In this group the document family is Extranjero
            ' every time, and only the returned per-country residence face varies.
            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaAlemaniaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.AlemaniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaAlemaniaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.AlemaniaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaBulgariaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.BulgariaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaChinaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ChinaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaCroaciaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.CroaciaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEspañaAnteriorCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EspañaResidenciaAntiguoCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEspañaAnteriorCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EspañaResidenciaAntiguoCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEspañaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EspañaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEspañaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EspañaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEspañaVerdeCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EspañaResidenciaCaraAVerdeNuevo

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEspañaVerdeCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EspañaResidenciaCaraBVerdeNuevo

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaFranciaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.FranciaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaFranciaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.FranciaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaItaliaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ItaliaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaItaliaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ItaliaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaNorwayCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.NorwayResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaNorwayCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.NorwayResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaPoloniaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PoloniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaPoloniaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PoloniaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaReinoUnidoCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ReinoUnidoResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaReinoUnidoCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ReinoUnidoResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaRuanaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.RumaniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaRuanaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.RumaniaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaIrlandaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IrlandaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaIrlandaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IrlandaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaGreciaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.GreciaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaGreciaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.GreciaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaSuecaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.SuciaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaSuecaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.SuciaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaBelgicaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.BelgicaResidenciaCaraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaBelgicaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.BelgicaResidenciaCaraB


                'FAKES 2

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaHollandaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.HollandaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaHollandaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.HollandaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaGAustriaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.AustriaResidenciaCaraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaGAustriaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.AustriaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaChequiaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ChequiaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaChequiaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ChequiaResidenciaCaraB


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaPortugalA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PortugalResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaPortugalB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PortugalResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaFinlandiaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.FinlandiaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaFinlandiaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.FinlandiaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaDanesaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.DanesaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaDanesaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.DanesaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaIslandiaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IslandiaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaIslandiaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IslandiaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEslovaquiaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EslovaquiaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEslovaquiaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EslovaquiaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEstoniaA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EstoniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eResidenciaEstoniaB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EstoniaResidenciaCaraB


                'NUEVAS DETECCIONES

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.EstoniaCaraA
                ' These newer detection values reuse faces already returned by the group above, so
                ' one project face can be reached from more than one detection value.
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EstoniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.EstoniaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EstoniaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.LituaniaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.LituaniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.LituaniaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.LituaniaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.RumaniaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.RumaniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.RumaniaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.RumaniaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.HolandaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.HollandaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.HolandaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.HollandaResidenciaCaraB


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirExtranjeroCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.RumaniaPermisoConducirCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirExtranjeroCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.RumaniaPermisoConducirCaraB


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.AlemaniaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.AlemaniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.AlemaniaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.AlemaniaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.BelgicaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.BelgicaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.BelgicaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.BelgicaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.BulgariaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IDBulgariaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.BulgariaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IDBulgariaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PortugalCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PortugalResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PortugalCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PortugalResidenciaCaraB
            ' Spanish driving-licence faces are tagged PermisoConducirExtranjero. In this function
            ' PermisoConducir is given only for the eDNIPermisoConducir faces and
            ' EeuuPermisoConducirOrCaraD.
            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirEspañaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirEspañaB
            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirEspañaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirEspañaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.FinlandiaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.FinlandiaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.FinlandiaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.FinlandiaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.GreciaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.GreciaResidenciaCaraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.GreciaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.GreciaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.IrlandaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IrlandaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.IrlandaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IrlandaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.ItaliaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ItaliaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.ItaliaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ItaliaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.LetoniaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ItaliaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.LetoniaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ItaliaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NorwayCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.NorwayResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NorwayCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.NorwayResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.SueciaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.SuciaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.SueciaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.SuciaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.CypriaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                ' The Cyprus A face is derived rather than named. GetCaraContrariaMismoDoc turns
                ' IdNacionalCypriaCaraB into its neighbouring value by the parity rule of EsCaraB,
                ' so this relies on the two Cyprus faces being adjacent in the enumeration.
                Return GetCaraContrariaMismoDoc(ntnTipoCarasDocumento.IdNacionalCypriaCaraB)

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.CypriaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IdNacionalCypriaCaraB



            'Los permisos de conducir extranjeros

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirExtranjeroCaraA
                ' Foreign driving-licence faces: the family is PermisoConducirExtranjero and the
                ' face is returned under the same name.
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirExtranjeroCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirExtranjeroCaraB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirExtranjeroCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirEspañaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirEspañaA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirEspañaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirEspañaB


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.EspañaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EspañaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.EspañaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.EspañaResidenciaCaraB


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirBulgariaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirBulgariaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirBulgariaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirBulgariaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirCroaciaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirCroaciaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirCroaciaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirCroaciaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirChequiaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirChequiaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirChequiaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirChequiaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirEstonioraA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirEstonioraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirEstonioraB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirEstonioraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirGreciaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirGreciaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirGreciaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirGreciaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirItaliaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirItaliaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirItaliaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirItaliaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirLetoniaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirLetoniaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirLetoniaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirLetoniaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirFinlandiaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirFinlandiaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirFinlandiaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirFinlandiaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirBelgicaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirBelgicaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirBelgicaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirBelgicaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirAlemaniaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirAlemaniaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirAlemaniaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirAlemaniaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirPoloniaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirPoloniaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirPoloniaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirPoloniaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirPortugalA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirPortugalA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirPortugalB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirPortugalB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirRumaniaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirRumaniaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirRumaniaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirRumaniaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirSueciaA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirSueciaA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirSueciaB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.PermisoConducirSueciaB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirPrueba
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.GreciaResidenciaCaraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoConducirEstonioraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PermisoConducirEstonioraB


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.DesconocidoTipoEUEEA
                tipoDocumento = ntnTipoDocumento.Extranjero

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNI30CaraA
                tipoDocumento = ntnTipoDocumento.eDNI30
                Return ntnTipoCarasDocumento.eDNI30CaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNI30CaraB

                tipoDocumento = ntnTipoDocumento.eDNI30
                Return ntnTipoCarasDocumento.eDNI30CaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.SueciaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.SuciaResidenciaCaraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.SueciaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.SuciaResidenciaCaraB


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.IrlandaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IrlandaResidenciaCaraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.IrlandaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.IrlandaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PortugalCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PortugalResidenciaCaraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PortugalCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PortugalResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PolandiaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PoloniaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PolandiaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.PoloniaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.FranciaCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.FranciaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.FranciaCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.FranciaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NIEcaraA
                tipoDocumento = ntnTipoDocumento.NIE
                Return ntnTipoCarasDocumento.NIECaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NIEcaraB
                tipoDocumento = ntnTipoDocumento.NIE
                Return ntnTipoCarasDocumento.NIECaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoResidenciaCaraA
                tipoDocumento = ntnTipoDocumento.PermisoResidencia
                Return ntnTipoCarasDocumento.PermisoResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoResidenciaCaraB
                tipoDocumento = ntnTipoDocumento.PermisoResidencia
                Return ntnTipoCarasDocumento.PermisoResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNI30CaraA
                tipoDocumento = ntnTipoDocumento.eDNI30
                Return ntnTipoCarasDocumento.eDNI30CaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNI30CaraB
                tipoDocumento = ntnTipoDocumento.eDNI30
                Return ntnTipoCarasDocumento.eDNI30CaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.AustriaVerdeCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.AustriaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.AustriaVerdeCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.AustriaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.ChequiaVerdeCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ChequiaResidenciaCaraA


            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.ChequiaVerdeCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.ChequiaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.HollandaVerdeCaraA
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.HollandaResidenciaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.HollandaVerdeCaraB
                tipoDocumento = ntnTipoDocumento.Extranjero
                Return ntnTipoCarasDocumento.HollandaResidenciaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.EeuuPermisoConducirOrCaraD
                tipoDocumento = ntnTipoDocumento.PermisoConducir
                Return ntnTipoCarasDocumento.EeuuPermisoConducirOrCaraD

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.FranciaPermisoConducirCaraA
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.FranciaPermisoConducirCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.FranciaPermisoConducirCaraB
                tipoDocumento = ntnTipoDocumento.PermisoConducirExtranjero
                Return ntnTipoCarasDocumento.FranciaPermisoConducirCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNI40CaraA
                tipoDocumento = ntnTipoDocumento.eDNI40
                Return ntnTipoCarasDocumento.eDNI40CaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.eDNI40CaraB

                tipoDocumento = ntnTipoDocumento.eDNI40
                Return ntnTipoCarasDocumento.eDNI40CaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoResidenciaEspañaCaraA
                tipoDocumento = ntnTipoDocumento.PermisoResidenciaEspaña
                Return ntnTipoCarasDocumento.ePermisoResidenciaEspañaCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.PermisoResidenciaEspañaCaraB
                tipoDocumento = ntnTipoDocumento.PermisoResidenciaEspaña
                Return ntnTipoCarasDocumento.ePermisoResidenciaEspañaCaraB

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NIEVerdeCaraA
                tipoDocumento = ntnTipoDocumento.NIEVerde
                Return ntnTipoCarasDocumento.NIEVerdeCaraA

            Case Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento.NIEVerdeCaraB
                tipoDocumento = ntnTipoDocumento.NIEVerde
                Return ntnTipoCarasDocumento.NIEVerdeCaraB


            Case Else
                ' Any detection value without its own Case ends here. The ByRef document family is
                ' not touched on this path.
                Return ntnTipoCarasDocumento.Desconocido
        End Select
    End Function
#End Region

    ''' <summary>
    ''' Classifies face A, and face B when ImageIDCaraB is non-zero, by template matching, and
    ''' writes the faces and document type into ResDocIdentidad. A face reported upside-down is
    ''' rotated 180 degrees in place, because the templates are upright. When the faces do not pair,
    ''' a chain of rules re-tests flipped clones or derives one face from the other, and confidences
    ''' decide which side to trust. Returns ErrorRutas when templates cannot be read, General with
    ''' the exception message, otherwise the result of the last rotation performed, or Correcto.
    ''' </summary>
    Public Function DetectarTipoPatron(ByRef ResDocIdentidad As Lorvivex.DigiIdentidad.Core.ntnDocumentoIdentidad, ByRef ImageIDCaraA As Integer, Optional ByRef ImageIDCaraB As Integer = 0) As Resultado

        ' TipoDoc receives the document family implied by face B, kept apart from
        ' ResDocIdentidad.TipoDeDocumento, which face A sets. Several rules below compare it with
        ' eDNI or Extranjero. TipodocumentoAux only absorbs the family from flipped re-checks, and
        ' the two Aux face variables hold their detected faces.
        Dim TipoDoc As New Lorvivex.DigiIdentidad.Core.ntnTipoDocumento
        Dim TipodocumentoAux As New Lorvivex.DigiIdentidad.Core.ntnTipoDocumento
        Dim TipodocumentoAux1 As Lorvivex.DigiIdentidad.Core.ntnTipoCarasDocumento
        Dim TipodocumentoAux2 As Lorvivex.DigiIdentidad.Core.ntnTipoCarasDocumento

        ' Starts as Correcto and is replaced only by an error or by each rotation's result, so the
        ' value returned reflects the last of these.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto

        ' Confidences of the first match for each face. They stay 0 when a face is not examined,
        ' and they decide which face to trust in the final Else branch.
        Dim dbardnidadA As Double = 0
        Dim dbardnidadB As Double = 0

        Try

            Dim EstaRotadaA As Boolean = False
            Dim EstaRotadaB As Boolean = False

            ' CheckImageType fills EstaRotadaA through its ByRef argument. A Nothing list is
            ' treated as a failure to read the template set and ends the method with ErrorRutas.
            Dim ResulTipos As List(Of MatchPairConfidenceIdImageType) = oDeteccionTipos.CheckImageType(ImageIDCaraA, EstaRotadaA)
            If ResulTipos Is Nothing Then
                oResultado.Codigo = EResultado.ErrorRutas
                oResultado.Texto = "Error en la Detección de Tipos: No se han podido leer los patrones. Revise su instalación"
                Return oResultado
            End If


            ' Only the first entry of the list is used, both as the detected face and as its
            ' confidence.
            Dim tipoimage As Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento = ResulTipos(0).IdImageType
            dbardnidadA = ResulTipos(0).Confidence

            'Si ha detectado un tipo rotamos la cara 180 grados, ya que los patrones estan siempre corregisdos 
            If EstaRotadaA Then
                ' Rotates the stored image so it matches the upright templates; True marks face A.
                ' oResultado takes the rotation's result, but detection carries on regardless.
                oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, True).RotarCara180Grados(ImageIDCaraA)
            End If

            ' Sets the front face and, through ByRef, the document family. When the detected value
            ' has no mapping, the face becomes Desconocido and TipoDeDocumento keeps its previous
            ' value.
            ResDocIdentidad.TipoDeDocumentoAnverso = TipoCaraDocumento(tipoimage, ResDocIdentidad.TipoDeDocumento)

            ' Zero is the Optional default and means no back image was supplied, so only face A is
            ' classified.
            If ImageIDCaraB <> 0 Then

                ' Same detection for face B. The log records the type found, or none, against the
                ' back image path.
                Dim ResulTiposB As List(Of MatchPairConfidenceIdImageType) = oDeteccionTipos.CheckImageType(ImageIDCaraB, EstaRotadaB)
                If ResulTiposB.Any Then
                    SimpleLog.Log(String.Format("Tipo detectado para {0} TIPO: {1}", ResDocIdentidad.RutaImagenReverso, ResulTiposB.First.IdImageType), False)
                Else
                    SimpleLog.Log(String.Format("NO he detectado tipo para {0}", ResDocIdentidad.RutaImagenReverso), False)
                End If
                tipoimage = ResulTiposB(0).IdImageType
                dbardnidadB = ResulTiposB(0).Confidence
                ' Face B's family goes into the local TipoDoc, so the document type already set
                ' from face A is not overwritten here.
                ResDocIdentidad.TipoDeDocumentoReverso = TipoCaraDocumento(tipoimage, TipoDoc)

                'Si ha detectado un tipo rotamos la cara 180 grados, ya que los patrones estan siempre corregisdos 
                If EstaRotadaB Then
                    ' Same upright correction as for face A, with False marking face B.
                    oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, False).RotarCara180Grados(ImageIDCaraB)
                End If

                ' Reconciliation runs only when SonCarasMismoDocumento rejects the pair. The
                ' branches are tried in order. A face is re-tested by flipping a clone 180
                ' degrees, which leaves the real image alone, and the real image is rotated only
                ' when the flipped test confirms the expected face.
                If Not SonCarasMismoDocumento(ResDocIdentidad.TipoDeDocumentoAnverso, ResDocIdentidad.TipoDeDocumentoReverso) Then
                    ' A front read as residence-permit B, with a back that looks like an eDNI or
                    ' is unknown, may be an upside-down eDNI front. Example: A =
                    ' PermisoResidenciaCaraB and B family eDNI; A is flipped, and if it now reads
                    ' eDNICaraA, A is rotated and the document becomes eDNI.
                    If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaCaraB AndAlso
                      (TipoDoc = ntnTipoDocumento.eDNI OrElse ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.Desconocido) Then
                        VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux1, ImageIDCaraA)
                        If TipodocumentoAux1 = ntnTipoCarasDocumento.eDNICaraA Then
                            oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, True).RotarCara180Grados(ImageIDCaraA)
                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI
                            ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNICaraA
                            ' The back is flipped and re-tested only when it read as eDNICaraA or
                            ' nothing, and it is rotated if the flip gives eDNICaraB.
                            If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNICaraA OrElse ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.Desconocido Then
                                'Se le pasa la imagen original ya que la rotada vs el revesarla tienen patrones iguales
                                VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux2, ImageIDCaraB)
                                If TipodocumentoAux2 = ntnTipoCarasDocumento.eDNICaraB Then
                                    oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, False).RotarCara180Grados(ImageIDCaraB)
                                End If
                            End If
                            ' Once the front is confirmed as eDNICaraA, the back is set to
                            ' eDNICaraB whether or not its own flip test succeeded.
                            ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNICaraB
                        End If
                    ElseIf ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.Desconocido AndAlso ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNICaraA Then
                        'Se le pasa la imagen original ya que la rotada vs el revesarla tienen patrones iguales
                        VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux2, ImageIDCaraB)
                        ' Front DNICaraA with an unreadable back: if the flipped back reads
                        ' DNICaraB, the back was upside-down. It is then rotated and both faces
                        ' are fixed as a DNI pair; otherwise nothing changes.
                        If TipodocumentoAux2 = ntnTipoCarasDocumento.DNICaraB Then
                            oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, False).RotarCara180Grados(ImageIDCaraB)
                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNI
                            ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNICaraA
                            ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.DNICaraB
                        End If
                    ElseIf ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.Desconocido AndAlso ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNICaraB Then 'las caras está puestas al revés, hay que darle la vuelta
                        'Se le pasa la imagen original ya que la rotada vs el revesarla tienen patrones iguales
                        VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux2, ImageIDCaraB)
                        ' Mirror of the previous rule for a front read as DNICaraB. A flipped back
                        ' reading DNICaraA rotates the back and records the pair in scan order,
                        ' front B and back A, without swapping the images.
                        If TipodocumentoAux2 = ntnTipoCarasDocumento.DNICaraA Then
                            oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, False).RotarCara180Grados(ImageIDCaraB)
                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNI
                            ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNICaraB
                            ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.DNICaraA
                        End If
                    ElseIf ResDocIdentidad.TipoDeDocumentoReverso <> ntnTipoCarasDocumento.NoEsDocumentodeIdentidad AndAlso
                      ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.Desconocido Then

                        ' Front unknown but back recognised, so the rules key on the back face. A
                        ' back of eDNICaraA with a front that flips to PermisoResidenciaCaraA
                        ' means a residence permit. The front is rotated, both faces are set to
                        ' the permit pair, and the back is rotated as well if its flip reads
                        ' PermisoResidenciaCaraB.
                        If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNICaraA Then
                            VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux1, ImageIDCaraA)
                            If TipodocumentoAux1 = ntnTipoCarasDocumento.PermisoResidenciaCaraA Then
                                oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, True).RotarCara180Grados(ImageIDCaraA)
                                ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.PermisoResidencia
                                ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaCaraA
                                ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.PermisoResidenciaCaraB
                                VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux2, ImageIDCaraB)
                                If TipodocumentoAux2 = ntnTipoCarasDocumento.PermisoResidenciaCaraB Then
                                    oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, False).RotarCara180Grados(ImageIDCaraB)
                                End If
                            Else
                                ' When the flipped front shows no permit, the front is taken as
                                ' the partner face of the back, computed through
                                ' GetCaraContrariaMismoDoc.
                                ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                            End If
                        ElseIf ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.Desconocido AndAlso ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNI40CaraA Then
                            ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNI40CaraB
                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI40
                        ElseIf ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNI40CaraA Then
                            ' A back read as eDNI40CaraA with an unknown front makes the front
                            ' eDNI40CaraB and the type eDNI40, with no flip test.
                            ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNI40CaraB
                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI40
                        ElseIf ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.PermisoResidenciaCaraB Then
                            'Deteccion de permisos de residencia
                            VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux1, ImageIDCaraA)
                            ' A back read as residence-permit B may really be an eDNI. If the
                            ' flipped front reads eDNICaraB, the front is rotated and the type set
                            ' to eDNI, and then the back is flipped. The back is either confirmed
                            ' and rotated as eDNICaraA, or else the front is recomputed from the
                            ' back's permit face, replacing eDNICaraB.
                            If TipodocumentoAux1 = ntnTipoCarasDocumento.eDNICaraB Then 'Era un DNI no un permiso de residencia
                                oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, True).RotarCara180Grados(ImageIDCaraA)
                                ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI
                                ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNICaraB
                                VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux2, ImageIDCaraB)
                                If TipodocumentoAux2 = ntnTipoCarasDocumento.eDNICaraA Then
                                    oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, False).RotarCara180Grados(ImageIDCaraB)
                                    ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNICaraA
                                Else
                                    ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                                End If
                            Else
                                ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                            End If

                        ElseIf TipoDoc = ntnTipoDocumento.Extranjero Then
                            ' When the back's mapped family is Extranjero, the front is fixed as
                            ' its partner face with no image re-test.
                            ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.Extranjero
                        ElseIf ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.DNICaraA Then 'Se le pasa la imagen original ya que la rotada vs el revesarla tienen patrones iguales
                            ' Back DNICaraA with an unknown front: the front is rotated only if
                            ' its flip reads DNICaraB. The pair is recorded as DNI with front
                            ' DNICaraB in either case.
                            VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux1, ImageIDCaraA)

                            If TipodocumentoAux1 = ntnTipoCarasDocumento.DNICaraB Then
                                oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, True).RotarCara180Grados(ImageIDCaraA)
                            End If

                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNI
                            ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNICaraB
                        Else
                            ' Default for a recognised back: the front becomes its partner face,
                            ' and the document type is derived from the back face.
                            ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                            ' The return value is discarded, and the call is made only for its
                            ' ByRef document type. A project face value is passed where a
                            ' detection face is expected, so the Case match is made on its numeric
                            ' value.
                            TipoCaraDocumento(ResDocIdentidad.TipoDeDocumentoReverso, ResDocIdentidad.TipoDeDocumento)

                        End If

                    Else
                        ' Neither unknown-face rule applied. Face A is trusted when its confidence
                        ' is at least B's and A is a real face, or when B is more confident but B
                        ' is NoEsDocumentodeIdentidad or Desconocido. Example: A = DNICaraA at 80
                        ' and B = NIECaraA at 90 go to the Else branch, so the front becomes
                        ' NIECaraA's partner and the type comes from the back.
                        If (dbardnidadA >= dbardnidadB AndAlso ResDocIdentidad.TipoDeDocumentoAnverso <> ntnTipoCarasDocumento.NoEsDocumentodeIdentidad AndAlso ResDocIdentidad.TipoDeDocumentoAnverso <> ntnTipoCarasDocumento.Desconocido) OrElse
                        (dbardnidadA < dbardnidadB AndAlso (ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.NoEsDocumentodeIdentidad OrElse ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.Desconocido)) Then

                            ' Special case on the trust-A side: back family Extranjero and front
                            ' permisoConducirB. The front is rotated when its flip matches the
                            ' back's partner face. In any case the front is replaced by that
                            ' partner and the type set to Extranjero, so here the back decides.
                            If TipoDoc = ntnTipoDocumento.Extranjero AndAlso ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.permisoConducirB Then

                                VoltearyDetectarTipoPatron(TipodocumentoAux, TipodocumentoAux1, ImageIDCaraA)
                                If TipodocumentoAux1 = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso) Then
                                    oResultado = New Lorvivex.DigiIdentidad.Core.RotarDocumentoidentidad(ResDocIdentidad, True).RotarCara180Grados(ImageIDCaraA)
                                End If
                                ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                                ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.Extranjero
                            ElseIf ResDocIdentidad.TipoDeDocumentoReverso <> ResDocIdentidad.TipoDeDocumentoAnverso OrElse dbardnidadB <> 100 Then 'Nieve
                                If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.NIEVerdeCaraB OrElse ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.NIEVerdeCaraA Then
                                    ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                                    ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.NIEVerde
                                Else
                                    ResDocIdentidad.TipoDeDocumentoReverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoAnverso)
                                End If
                            End If

                        Else
                            ' Trust-B side. An unknown front with a back of PermisoResidenciaCaraB
                            ' or DNICaraA has its back reset to Desconocido instead of being used.
                            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.Desconocido AndAlso (ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.PermisoResidenciaCaraB OrElse ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.DNICaraA) Then 'Problema de keras con т y f
                                ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.Desconocido
                            ElseIf ResDocIdentidad.TipoDeDocumentoReverso <> ntnTipoCarasDocumento.NoEsDocumentodeIdentidad AndAlso ResDocIdentidad.TipoDeDocumentoReverso <> ntnTipoCarasDocumento.Desconocido Then

                                ' Any other recognised back makes the front its partner face and
                                ' recomputes the document type from the back, using the same
                                ' cross-enumeration call as above.
                                ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                                TipoCaraDocumento(ResDocIdentidad.TipoDeDocumentoReverso, ResDocIdentidad.TipoDeDocumento)
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception in detection, mapping or rotation ends processing here. Faces already
            ' written into ResDocIdentidad stay as they are.
            oResultado.Codigo = EResultado.General
            oResultado.Texto = ex.Message
        End Try

        Return oResultado
    End Function


    ''' <summary>
    ''' True when the text contains the double filler "&lt;&lt;" used in ICAO machine-readable
    ''' zones, at any position. A Nothing string throws instead of returning False.
    ''' </summary>
    Public Function EsCaraBPorTenerICAO(strCad As String) As Boolean
        EsCaraBPorTenerICAO = False
        If strCad.IndexOf("<<") >= 0 Then
            EsCaraBPorTenerICAO = True
        End If
    End Function

    ''' <summary>
    ''' True when any of three substrings is found, one of them with a stray space. Or evaluates all
    ''' three searches, and the default IndexOf comparison is case-sensitive.
    ''' </summary>
    Public Function EsCaraDniPorOcr(strcad As String) As Boolean
        EsCaraDniPorOcr = False
        If strcad.IndexOf("IDESP") >= 0 Or strcad.IndexOf("I DESP") >= 0 Or strcad.IndexOf("IDES") >= 0 Then
            EsCaraDniPorOcr = True
        End If
    End Function

#Region "Alternar caras del anverso al reverso"
    ''' <summary>
    ''' Swaps the two faces through a temporary. Both parameters are ByRef, so the caller's
    ''' variables are exchanged.
    ''' </summary>
    Public Sub AlternarCaras(ByRef tipoA As ntnTipoCarasDocumento, ByRef tipoB As ntnTipoCarasDocumento)
        Dim atmp As ntnTipoCarasDocumento

        atmp = tipoA
        tipoA = tipoB
        tipoB = atmp
    End Sub
#End Region

#Region "Devuelve la cara A o B del mismo tipo de documento en función de la cara que se pasa como parámetro"
    ''' <summary>
    ''' Returns the other face of the same document from the enumeration layout: a B face (per
    ''' EsCaraB) steps down one, anything else steps up one. Examples: 7 → 6, 6 → 7, 132 → 131, 131
    ''' → 132. Many rules in DetectarTipoPatron derive a missing face this way, so each document's A
    ''' and B faces must stay adjacent in the enumeration.
    ''' </summary>
    Public Function GetCaraContrariaMismoDoc(TipoCara As ntnTipoCarasDocumento) As ntnTipoCarasDocumento
        If EsCaraB(TipoCara) Then
            Return TipoCara - 1
        Else
            Return TipoCara + 1
        End If
    End Function
#End Region

#Region "Devuelve si ses una línea que indica el motivo de la expedición de la Tarjeta de Residencia"

    'Función que deriva de VerificarQueEsResidenciaNie. La usamos para que los reconocimientos
    'solo intenten buscar el código MRZ en las líneas que son candidatas
    Public Function EsLineaMotivoExpedicion(strcad As String) As Boolean
        EsLineaMotivoExpedicion = False

        ' Lines of 8 characters or fewer, and lines that IsNumeric accepts as a number, are
        ' rejected first. Examples: "RESID" (5 characters) and "12345678901" both give False.
        If strcad.Length <= 8 OrElse IsNumeric(strcad) Then
            Exit Function
        End If

        ' Whole words are tried first, and the ElseIf then accepts fragments and misread
        ' spellings. Example: "PERMISO DE TRABAJO" matches here, while "TARJETA RESID." matches
        ' the fragment list. The searches are case-sensitive, so lowercase text never matches.
        If strcad.IndexOf("RESIDENCIA") >= 0 OrElse strcad.IndexOf("RESDENCIA") >= 0 OrElse strcad.IndexOf("TRABAJO") >= 0 Then
            EsLineaMotivoExpedicion = True

            'detectar si es una residencia de inicio dandole la vuelta al documento
        ElseIf strcad.IndexOf("DENCIA") >= 0 OrElse strcad.IndexOf("RESID") >= 0 OrElse strcad.IndexOf("RESDENCIA") >= 0 OrElse strcad.IndexOf("RESIDENCUX") >= 0 OrElse strcad.IndexOf("RESIQENCIA") >= 0 _
      OrElse strcad.IndexOf("REQDENQA") >= 0 Then
            EsLineaMotivoExpedicion = True

        End If

    End Function
#End Region

#Region "DetectarTipoPatron Voltear"
    ''' <summary>
    ''' Detects the face type of an image turned 180 degrees without altering it. A clone is rotated
    ''' and classified, and it is released on every path, including the template-error and exception
    ''' paths. The result goes into the ByRef TipoCaraA and TipoDoc. When templates cannot be read
    ''' or an exception occurs first, TipoCaraA keeps whatever value the caller passed in, and
    ''' DetectarTipoPatron then compares that value.
    ''' </summary>
    Public Function VoltearyDetectarTipoPatron(ByRef TipoDoc As ntnTipoDocumento, ByRef TipoCaraA As ntnTipoCarasDocumento, ByVal ImageIDCaraA As Integer) As Resultado

        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        ' The clone is created before the Try, so the final release always has a handle to free.
        Dim ImageID As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

        Try
            oGdPictureImaging.Rotate(ImageID, System.Drawing.RotateFlipType.Rotate180FlipNone)

            ' Called without the rotation flag, so no orientation is reported for the flipped
            ' clone; only the first match is used.
            Dim ResulTipos As List(Of MatchPairConfidenceIdImageType) = oDeteccionTipos.CheckImageType(ImageID)
            If ResulTipos Is Nothing Then
                oResultado.Codigo = EResultado.ErrorRutas
                oResultado.Texto = "Error en la Detección de Tipos: No se han podido leer los patrones. Revise su instalación."
                oGdPictureImaging.ReleaseGdPictureImage(ImageID)
                Return oResultado
            End If

            Dim tipoimage As Lorvivex.DigiIdentidad.DeteccionTipos.ntnTipoCarasDocumento = ResulTipos(0).IdImageType
            Dim ardni As Double = ResulTipos(0).Confidence


            ' TipoDoc changes only when the flipped face maps to a project face. For an unmapped
            ' result, only TipoCaraA changes, to Desconocido.
            TipoCaraA = TipoCaraDocumento(tipoimage, TipoDoc)

        Catch ex As Exception
            oResultado.Codigo = EResultado.General
            oResultado.Texto = ex.Message
        End Try

        oGdPictureImaging.ReleaseGdPictureImage(ImageID)
        Return oResultado

    End Function
#End Region

#Region "Funciones auxiliares"

#Region "Es documento más grande conocido... Ej. pasaporte abierto"
    Public Function EsTamannoMasGrandeDocConocido(pdAnchoCentimetros As Double, pdAltoCentimetros As Double) As Boolean
        ' True for anything above 23 × 18.5 cm in either orientation. Examples: 24 × 19 → True, 19
        ' × 24 → True, 24 × 18 → False.
        Return (pdAnchoCentimetros > 23.0 AndAlso pdAltoCentimetros > 18.5) OrElse (pdAnchoCentimetros > 18.5 AndAlso pdAltoCentimetros > 23.0)
    End Function
#End Region

#Region "Función que dice si es el tamaño del documento más grande: dni"
    Public Function EsTamannoMasGrandeDocTarjetaDNI(pdAnchoCentimetros As Double, pdAltoCentimetros As Double) As Boolean
        ' True when the width exceeds 8.662 cm or the height exceeds 5.6 cm; the third clause
        ' tests a portrait card against the swapped maxima. Examples: 8.56 × 5.4 → False, 8.7 ×
        ' 5.0 → True, 8.0 × 5.7 → True.
        Return (pdAnchoCentimetros > 8.662 OrElse
            pdAltoCentimetros > 5.6 OrElse (pdAnchoCentimetros > C_MAX_ALTO_DNI AndAlso pdAltoCentimetros > C_MAX_ANCHO_DNI))
    End Function
#End Region

#Region "Devuelve si es Pasaporte... solo pagina de datos sin recortar... orientación vertical"
    ''' <summary>
    ''' All bounds are exclusive: 12.5 × 17.6 → True, but 11.5 × 17.6 → False. A 12 × 16.5 page also
    ''' passes EsPasaporteVerticalA5MalRecortado.
    ''' </summary>
    Public Function EsPasaporteVerticalSinRecortar(pAncho As Double, pAlto As Double) As Boolean
        'los pasaportes tienen un ancho de entre 11,5 a 15 cm y un Alto de entre 16 a 22,5
        Return pAncho > 11.5 AndAlso pAlto > 16.0 AndAlso pAncho < 15.0 AndAlso pAlto < 22.5
    End Function
#End Region

#Region "Devuelve si es Pasaporte... solo pagina de datos sin recortar... orientación Horizontal"
    ''' <summary>
    ''' Landscape test with its own limits: height between 11.5 and 13.8 cm and width between 16 and
    ''' 18.5 cm, all exclusive. Examples: 17 × 12.5 → True, 17 × 14 → False.
    ''' </summary>
    Public Function EsPasaporteHorizontalSinRecortar(pAncho As Double, pAlto As Double) As Boolean
        'los pasaportes tienen un ancho de entre 11,5 a 15 cm y un Alto de entre 16 a 22,5
        Return pAlto > 11.5 AndAlso pAncho > 16.0 AndAlso pAlto < 13.8 AndAlso pAncho < 18.5
    End Function
#End Region


#Region "Devuelve si es Pasaporte... solo pagina de datos sin recortar pero demasiado manipulado entre a4 y a5... orientación vertical"
    ''' <summary>
    ''' Width between 11.5 and 15 cm and height between 13.8 and 17 cm, exclusive. Example: 12 × 15
    ''' → True.
    ''' </summary>
    Public Function EsPasaporteVerticalA5MalRecortado(pAncho As Double, pAlto As Double) As Boolean
        'Un pasaporte abierto en a4 .. y mal recortado en a5 ante un acceso necesitado. Las dos paginas de datos... entre 13,9 y
        'los pasaportes tienen un ancho de entre 11,5 a 15 cm y un Alto de entre 16 a 22,5
        Return pAlto > 13.8 AndAlso pAncho > 11.5 AndAlso pAlto < 17 AndAlso pAncho < 15.0
    End Function
#End Region

#Region "Devuelve si es Pasaporte... solo pagina de datos sin recortar pero demasiado manipulado entre a4 y a5... orientación horizontal"
    ''' <summary>
    ''' Landscape counterpart: width between 13.8 and 17 cm and height between 11.5 and 15 cm,
    ''' exclusive. Examples: 15 × 12 → True, 17 × 12 → False.
    ''' </summary>
    Public Function EsPasaportehorintalA5MalRecortado(pAncho As Double, pAlto As Double) As Boolean
        'Un pasaporte abierto en a4 .. y mal recortado en a5 ante un acceso necesitado. Las dos paginas de datos... entre 13,9 y
        Return pAncho > 13.8 AndAlso pAlto > 11.5 AndAlso pAncho < 17.0 AndAlso pAlto < 15.0
    End Function
#End Region


#End Region

#Region "Devuelve el alto en centimetros"
    ''' <summary>
    ''' Height counterpart of AnchoenCentimetros: inches times 2.54, with 0 returned on any
    ''' exception.
    ''' </summary>
    Public Function AltoenCentimetros(ImageID As Integer) As Double
        Try
            AltoenCentimetros = oGdPictureImaging.GetHeightInches(ImageID)
            AltoenCentimetros *= C_CMXPULGADA
        Catch ex As Exception
            AltoenCentimetros = 0
        End Try
    End Function
#End Region

#Region "Detectar si es un pasaporte Fujitsu"
    ''' <summary>
    ''' Matches a 10.3–11 by 14.6–15 cm frame in either orientation, with exclusive bounds.
    ''' Examples: 10.5 × 14.8 → True, 14.8 × 10.5 → True, 10.5 × 15.0 → False.
    ''' </summary>
    Public Function EsTamannoLamparaFujitsuFi6x(pAncho As Double, pAlto As Double) As Boolean
        'Lámpara fujitsu Fi 6110 --> 10,5 x 15 cms . +-

        Return (pAlto > 14.6 AndAlso pAncho > 10.3 AndAlso pAlto < 15.0 AndAlso pAncho < 11) OrElse (pAncho > 14.6 AndAlso pAlto > 10.3 AndAlso pAncho < 15.0 AndAlso pAlto < 11)

    End Function
#End Region


#Region "Detectar si es un pasaporte A5 escaneado con una camara Avision"
    ''' <summary>
    ''' Matches a 14.5–15.2 by 20.9–21.4 cm frame in either orientation, with exclusive bounds.
    ''' Examples: 15.0 × 21.0 → True, 21.0 × 15.0 → True, 15.0 × 21.5 → False.
    ''' </summary>
    Public Function EsTamannoLamparaAvisionA5(pAncho As Double, pAlto As Double) As Boolean
        'Lámpara Avision A5 --> 14,82 x 21.1 cms . + -

        Return (pAlto > 14.5 AndAlso pAncho > 20.9 AndAlso pAlto < 15.2 AndAlso pAncho < 21.4) OrElse (pAncho > 14.5 AndAlso pAlto > 20.9 AndAlso pAncho < 15.2 AndAlso pAlto < 21.4)

    End Function
#End Region

#Region "Detectar si un pasaporte está rotado"
    ''' <summary>
    ''' True only when CalcularROI_MZRPasaporteInvertido returns Correcto for the image. Any other
    ''' code, or an exception, gives False. A new Class_Pasaportes_DetectarZonaMZRInvertidas
    ''' instance is created on each call.
    ''' </summary>
    Public Function EsPaspaorteRotado(ID_image As Integer) As Boolean
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Dim EsPasarporteRotado As Boolean = False
        Dim oClass_Pasaportes_DetectarZonaMZRInvertidas As New Class_Pasaportes_DetectarZonaMZRInvertidas
        Try
            oResultado = oClass_Pasaportes_DetectarZonaMZRInvertidas.CalcularROI_MZRPasaporteInvertido(ID_image)

            If oResultado.Codigo = EResultado.Correcto Then
                EsPasarporteRotado = True
            End If
        Catch ex As Exception
            EsPasarporteRotado = False
        End Try
        Return EsPasarporteRotado

    End Function
#End Region
End Module
