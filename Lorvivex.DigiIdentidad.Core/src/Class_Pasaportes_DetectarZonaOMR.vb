' Finds a reference mark on a passport image by GdPicture template matching, in four variants: A6,
' A5 and their upside-down forms. Each method first makes sure
' ModHelper_Pasaportes_DetectarZonaMZR has loaded the template image and built the anchor
' template. It then creates the matching Class_ZonasPlantillas object to get a search rectangle
' around where the mark sits on the template, and calls FindAnchor inside that rectangle. The
' match position, size and accuracy land in the public fields, which the MZR classes read straight
' after the call.
Imports Lorvivex
Friend Class Class_Pasaportes_DetectarZonaOMR
    ''' <summary>
    ''' These are passed to FindAnchor as output arguments and receive the last match; read them
    ''' only after a Resultado of Correcto.
    ''' </summary>
    Public anchor_left As Integer = 0
    Public anchor_top As Integer = 0
    Public anchor_width As Integer = 0
    Public anchor_height As Integer = 0
    Public accuracyZonaOMR As Double = 0
    ''' <summary>
    ''' The matching mode shared by all four searches; it is set once here and never changed.
    ''' </summary>
    Private Mode As GdPicture9.OMRMode = GdPicture9.OMRMode.FavorQuality

    ''' <summary>
    ''' Uses the cached A6 anchor template and the search area from
    ''' Class_ZonasPlantillasPasaporteA6, 472×591 px centred on the template mark. A nonzero
    ''' FindAnchor status becomes EResultado.OMR, with the status number in the text.
    ''' </summary>
    Public Function DetectarZonaOMR_PasaportesA6(ByVal ID_Image As Integer) As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            ' Makes sure the cached anchor template exists before its module-level id is passed to
            ' FindAnchor below.
            CrearAnchorTemplatePaspportA6()
            Dim ret_ As Integer
            Dim oClassPlantillas_Pasaportes As New Class_ZonasPlantillasPasaporteA6
            ret_ = ModComponenteGdPicture.oGdPictureImaging.FindAnchor(ID_Image, ModHelper_Pasaportes_DetectarZonaMZR.Id_AnchorTemplatePassportA6, Mode, oClassPlantillas_Pasaportes.m_ROILeft, oClassPlantillas_Pasaportes.m_ROITop, oClassPlantillas_Pasaportes.m_ROIWidth, oClassPlantillas_Pasaportes.m_ROIHeight, anchor_left, anchor_top, anchor_width, anchor_height, accuracyZonaOMR)
            If ret_ <> 0 Then
                Res_.Codigo = EResultado.OMR
                Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA6 " & ret_
            End If
        Catch ex As Exception
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA6"
        End Try
        Return Res_
    End Function

    Public Function DetectarZonaOMR_PasaportesA5(ByVal ID_Image As Integer) As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            CrearAnchorTemplatePaspportA5()
            Dim ret_ As Integer

            Dim oClassPlantillas_Pasaportes As New Class_ZonasPlantillasPasaporteA5
            ret_ = ModComponenteGdPicture.oGdPictureImaging.FindAnchor(ID_Image, ModHelper_Pasaportes_DetectarZonaMZR.Id_AnchorTemplatePassportA5, Mode, oClassPlantillas_Pasaportes.m_ROILeft, oClassPlantillas_Pasaportes.m_ROITop, oClassPlantillas_Pasaportes.m_ROIWidth, oClassPlantillas_Pasaportes.m_ROIHeight, anchor_left, anchor_top, anchor_width, anchor_height, accuracyZonaOMR)
            If ret_ <> 0 Then
                Res_.Codigo = EResultado.OMR
                Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA5 " & ret_
            End If
        Catch ex As Exception
            ' Only the A5 path frees its cached template image and anchor on an exception, so the
            ' next call reloads the file and rebuilds the anchor.
            ModHelper_Pasaportes_DetectarZonaMZR.LiberarIDTemplatePassportA5()
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA5"
        End Try
        Return Res_
    End Function
    ''' <summary>
    ''' Follows the same steps with the inverted A5 template, whose 354×472 px search area sits near
    ''' the top right instead of the bottom left.
    ''' </summary>
    Public Function DetectarZonaOMR_PasaportesA5Invertido(ByVal ID_Image As Integer) As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            CrearAnchorTemplatePaspportA5Invertido()
            Dim ret_ As Integer

            Dim oClassPlantillas_Pasaportes As New Class_ZonasPlantillasPasaporteA5Invertidas
            ret_ = ModComponenteGdPicture.oGdPictureImaging.FindAnchor(ID_Image, ModHelper_Pasaportes_DetectarZonaMZR.Id_AnchorTemplatePassportA5Invertido, Mode, oClassPlantillas_Pasaportes.m_ROILeft, oClassPlantillas_Pasaportes.m_ROITop, oClassPlantillas_Pasaportes.m_ROIWidth, oClassPlantillas_Pasaportes.m_ROIHeight, anchor_left, anchor_top, anchor_width, anchor_height, accuracyZonaOMR)
            If ret_ <> 0 Then
                Res_.Codigo = EResultado.OMR
                Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA5 " & ret_
            End If
        Catch ex As Exception
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA5"
        End Try
        Return Res_
    End Function

    ''' <summary>
    ''' Inverted A6 variant; its 472×591 px search area is centred on the mark near the top right of
    ''' the template.
    ''' </summary>
    Public Function DetectarZonaOMR_PasaportesA6Invertido(ByVal ID_Image As Integer) As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            CrearAnchorTemplatePaspportA6Invertido()
            Dim ret_ As Integer

            Dim oClassPlantillas_Pasaportes As New Class_ZonasPlantillasPasaporteA6Invertidas
            ret_ = ModComponenteGdPicture.oGdPictureImaging.FindAnchor(ID_Image, ModHelper_Pasaportes_DetectarZonaMZR.Id_AnchorTemplatePassportA6Invertido, Mode, oClassPlantillas_Pasaportes.m_ROILeft, oClassPlantillas_Pasaportes.m_ROITop, oClassPlantillas_Pasaportes.m_ROIWidth, oClassPlantillas_Pasaportes.m_ROIHeight, anchor_left, anchor_top, anchor_width, anchor_height, accuracyZonaOMR)
            If ret_ <> 0 Then
                Res_.Codigo = EResultado.OMR
                Res_.Texto = "Error al detectar Zona OMR en el documento actual en DetectarZonaOMR_PasaportesA6 Invertido " & ret_
            End If
        Catch ex As Exception
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al detectar Zona OMR en el documento actual en PasaportesA6 Invertido "
        End Try
        Return Res_
    End Function
End Class
