''' <summary>
''' Sets a scan area for TWAIN as four edges (left, top, right, bottom), picked by document type and
''' by the configured scanner name. The constructor reads the scanner name once. A caller then runs
''' GetMedidasTwainPageLayout or one of the specific setters and reads the public fields afterwards.
''' Every setter overwrites all four fields, with left and top always 0.0, so the last call decides
''' the result.
''' </summary>
Friend Class ntnMedidasTwainPageLayout

    ''' <summary>
    ''' All four edges stay 0 until a setter runs.
    ''' </summary>
    Public dbIzda As Double = 0
    Public dbDcha As Double = 0
    Public dbArriba As Double = 0
    Public dbAbajo As Double = 0

    Private sNombreEscaner As String = ""

    Public Sub New()
        ' The scanner name is read only here, so a later configuration change is not seen by this
        ' instance.
        sNombreEscaner = Configuracion.Configuracion.GetEscanerNombre()
    End Sub

    ''' <summary>
    ''' A document type with no Case leaves the fields as the previous call set them.
    ''' DocumentoIdentidad takes the same card branch as eDNI.
    ''' </summary>
    Public Sub GetMedidasTwainPageLayout(ByVal eTipoDocumento As obmezaTipoDocumento)
        Select Case eTipoDocumento
            Case obmezaTipoDocumento.DNI, obmezaTipoDocumento.NIEAntiguo, obmezaTipoDocumento.PermisoConducir
                GetMedidasDocumentoIdentidadPlastificado()
            Case obmezaTipoDocumento.eDNI, obmezaTipoDocumento.Extranjero, obmezaTipoDocumento.NIE, obmezaTipoDocumento.PermisoResidencia
                GetMedidasDocumentoIdentidadTarjeta()
            Case obmezaTipoDocumento.Pasaporte
                GetMedidas_PasaporteHorizontal()
            Case obmezaTipoDocumento.Cheque
                GetMedidas_ChequeHorizontal()
            Case obmezaTipoDocumento.DNIAntiguo
                GetMedidas_DNIAntiguoHorizontal()
            Case obmezaTipoDocumento.DocumentoIdentidad
                GetMedidasDocumentoIdentidadTarjeta()
        End Select
    End Sub

    Public Sub GetMedidasDocumentoIdentidadPlastificado()
        ' ToUpper makes the match case-insensitive, so any name containing "brother ads" takes the
        ' Brother values.
        If sNombreEscaner.ToUpper.IndexOf("BROTHER ADS") >= 0 Then
            GetMedidasBrotherAds_Plastificado()
        Else
            GetMedidasHorizontal_Plastificado()
        End If
    End Sub

    Public Sub GetMedidasBrotherAds_Plastificado()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 2.2
        dbAbajo = 3.5
    End Sub

    Public Sub GetMedidasHorizontal_Plastificado()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 3.5
        dbAbajo = 2.4
    End Sub

    Public Sub GetMedidasBrotherAds_Enfundado()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 2.4
        dbAbajo = 4.2
    End Sub

    Public Sub GetMedidasDocumentoIdentidadTarjeta()
        If sNombreEscaner.ToUpper.IndexOf("BROTHER ADS") >= 0 Then
            GetMedidasBrotherAds_Enfundado()
        Else
            ' Other scanners use the laminated values for cards too, so both identity branches
            ' give 3.5 by 2.4 there.
            GetMedidasHorizontal_Plastificado()
        End If
    End Sub

    Public Sub GetMedidas_ChequeHorizontal()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 7.0
        dbAbajo = 3.1
    End Sub

    ''' <summary>
    ''' The vertical setters swap the horizontal right and bottom, for example 7.0 by 3.1 becomes
    ''' 3.1 by 7.0. The dispatcher picks only the horizontal ones.
    ''' </summary>
    Public Sub GetMedidas_ChequeVertical()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 3.1
        dbAbajo = 7.0
    End Sub

    Public Sub GetMedidas_DNIAntiguoHorizontal()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 4.04
        dbAbajo = 2.77
    End Sub

    Public Sub GetMedidas_DniAntiguoVertical()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 2.77
        dbAbajo = 4.04
    End Sub

    Public Sub GetMedidas_PasaporteHorizontal()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 6.83
        dbAbajo = 4.99
    End Sub

    Public Sub GetMedidas_PasaporteVertical()
        dbIzda = 0.0
        dbArriba = 0.0
        dbDcha = 4.99
        dbAbajo = 6.83
    End Sub

End Class
