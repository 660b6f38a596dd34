' Keeps process-wide GdPicture ids for the passport template images and for the anchor templates
' cut from them, and builds each one on first use. A Crear method loads its template image through
' CargarPlantillaId_TemplatePassPort. Then, if its anchor id is still 0, it creates the anchor
' from the mark rectangle given by the matching Class_ZonasPlantillas class. The
' Class_Pasaportes_DetectarZonaOMR searches call a Crear method before each FindAnchor and pass
' the anchor id to GdPicture. LiberarIDTemplatePassportA5 returns the A5 pair to the unbuilt
' state.
Imports Lorvivex
Friend Module ModHelper_Pasaportes_DetectarZonaMZR

    ''' <summary>
    ''' Image ids from CreateGdPictureImageFromFile; zero or below means the image is not loaded.
    ''' </summary>
    Public Id_TemplatePassportA6 As Integer = 0
    Public Id_TemplatePassportA5 As Integer = 0
    ''' <summary>
    ''' Anchor template ids from CreateAnchorTemplate; 0 means not built, and a nonzero id is reused
    ''' on every later call.
    ''' </summary>
    Public Id_AnchorTemplatePassportA6 As Integer = 0
    Public Id_AnchorTemplatePassportA5 As Integer = 0
    Public Id_TemplatePassportA6Invertido As Integer = 0
    Public Id_TemplatePassportA5Invertido As Integer = 0
    Public Id_AnchorTemplatePassportA6Invertido As Integer = 0
    Public Id_AnchorTemplatePassportA5Invertido As Integer = 0

    ''' <summary>
    ''' Id_TemplatePassport is ByRef, so the module field itself receives the new id. An id above 0
    ''' returns Correcto at once without touching the disk, so each file is read only once per
    ''' field. A missing file gives ErrorRutas, and a failed load gives ErrorImagen.
    ''' </summary>
    Private Function CargarPlantillaId_TemplatePassPort(ByRef Id_TemplatePassport As Integer, ByVal NomPlantilla As String) As Resultado
        Dim Res_ As New Resultado
        Res_.Codigo = EResultado.Correcto
        Dim RutaPlantilla As String = ""
        Try
            If Id_TemplatePassport <= 0 Then
                ' The file name is joined to the folder returned by Configuracion.RutaPatrones.
                RutaPlantilla = IO.Path.Combine(Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion.RutaPatrones(), NomPlantilla)
                If String.IsNullOrEmpty(RutaPlantilla) OrElse Not IO.File.Exists(RutaPlantilla) Then
                    Res_.Codigo = EResultado.ErrorRutas
                    Res_.Texto = "Error al Obtener Plantilla Pasaportes A6. Archivo no encontrado: " & RutaPlantilla
                    Return Res_
                End If
                Id_TemplatePassport = ModComponenteGdPicture.oGdPictureImaging.CreateGdPictureImageFromFile(RutaPlantilla)
                ' A load counts as good only when GdPicture's status is OK and the returned id is
                ' nonzero.
                If ModComponenteGdPicture.oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK OrElse Id_TemplatePassport = 0 Then
                    Res_.Codigo = EResultado.ErrorImagen
                    Res_.Texto = "Error al Obtener Plantilla Pasaportes A6. No se ha podido cargar el archivo: " & RutaPlantilla
                    Return Res_
                End If
            End If
        Catch ex As Exception
            Res_.Codigo = EResultado.ErrorImagen
            Res_.Texto = "Error al Obtener Plantilla Pasaportes en CargarPlantillaId_TemplatePassPortA6"
        End Try
        Return Res_
    End Function
    ''' <summary>
    ''' Each of these loaders returns the shared loader's result for its own field and file name.
    ''' </summary>
    Public Function CargarPlantillaIdTemplatePassportA6() As Resultado
        Dim Res_ As New Resultado
        Res_.Codigo = EResultado.Correcto
        Return CargarPlantillaId_TemplatePassPort(Id_TemplatePassportA6, "PassportTemplateA6.bin")
    End Function
    Public Function CargarPlantillaIdTemplatePassportA5() As Resultado
        Dim Res_ As New Resultado
        Res_.Codigo = EResultado.Correcto
        Return CargarPlantillaId_TemplatePassPort(Id_TemplatePassportA5, "PassportTemplateA5.bin")
    End Function
    Public Function CargarPlantillaIdTemplatePassportA5Invertido() As Resultado
        Dim Res_ As New Resultado
        Res_.Codigo = EResultado.Correcto
        Return CargarPlantillaId_TemplatePassPort(Id_TemplatePassportA5Invertido, "PassportTemplateA5InvertedImages.bin")
    End Function
    ''' <summary>
    ''' Loads PassportTemplateA6.bin first; if that fails, its code is returned and no anchor is
    ''' built.
    ''' </summary>
    Public Function CrearAnchorTemplatePaspportA6() As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            Res_ = CargarPlantillaId_TemplatePassPort(Id_TemplatePassportA6, "PassportTemplateA6.bin")
            If Res_.Codigo <> EResultado.Correcto Then Return Res_

            Dim oClassPlantillas_Pasaportes As New Class_ZonasPlantillasPasaporteA6
            ' The anchor is built only while the id is 0, from the rectangle (57, 982, 119×34). A
            ' failed CreateAnchorTemplate leaves 0, so the next call tries again.
            If Id_AnchorTemplatePassportA6 = 0 Then
                Id_AnchorTemplatePassportA6 = ModComponenteGdPicture.oGdPictureImaging.CreateAnchorTemplate(Id_TemplatePassportA6, oClassPlantillas_Pasaportes.m_AnchorLeft, oClassPlantillas_Pasaportes.m_AnchorTop, oClassPlantillas_Pasaportes.m_AnchorWidth, oClassPlantillas_Pasaportes.m_AnchorHeight)
                If Id_AnchorTemplatePassportA6 = 0 Then
                    Res_.Codigo = EResultado.OMR
                    Res_.Texto = "Error al Crear Zona OMR en Plantilla Pasaportes en CrearAnchorTemplatePaspportA6"
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes EResultado.OMR.
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al Crear Zona OMR en Plantilla Pasaportes en CrearAnchorTemplatePaspportA6"
        End Try
        Return Res_
    End Function
    ''' <summary>
    ''' A5 variant, cutting the rectangle (90, 1863, 123×39) from PassportTemplateA5.bin.
    ''' </summary>
    Public Function CrearAnchorTemplatePaspportA5() As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            Res_ = CargarPlantillaId_TemplatePassPort(Id_TemplatePassportA5, "PassportTemplateA5.bin")
            If Res_.Codigo <> EResultado.Correcto Then Return Res_

            Dim oClassPlantillas_Pasaportes As New Class_ZonasPlantillasPasaporteA5
            If Id_AnchorTemplatePassportA5 = 0 Then
                Id_AnchorTemplatePassportA5 = ModComponenteGdPicture.oGdPictureImaging.CreateAnchorTemplate(Id_TemplatePassportA5, oClassPlantillas_Pasaportes.m_AnchorLeft, oClassPlantillas_Pasaportes.m_AnchorTop, oClassPlantillas_Pasaportes.m_AnchorWidth, oClassPlantillas_Pasaportes.m_AnchorHeight)
                If Id_AnchorTemplatePassportA5 = 0 Then
                    Res_.Codigo = EResultado.OMR
                    Res_.Texto = "Error al Crear Zona OMR en Plantilla Pasaportes en CrearAnchorTemplatePaspportA5"
                End If
            End If
        Catch ex As Exception
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al Crear Zona OMR en Plantilla Pasaportes en CrearAnchorTemplatePaspportA6"
        End Try
        Return Res_
    End Function
    ''' <summary>
    ''' Inverted A5 variant, cutting the rectangle (1278, 177, 105×39) from
    ''' PassportTemplateA5InvertedImages.bin.
    ''' </summary>
    Public Function CrearAnchorTemplatePaspportA5Invertido() As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            Res_ = CargarPlantillaId_TemplatePassPort(Id_TemplatePassportA5Invertido, "PassportTemplateA5InvertedImages.bin")
            If Res_.Codigo <> EResultado.Correcto Then Return Res_

            Dim oClassPlantillas_Pasaportes As New Class_ZonasPlantillasPasaporteA5Invertidas
            If Id_AnchorTemplatePassportA5Invertido = 0 Then
                Id_AnchorTemplatePassportA5Invertido = ModComponenteGdPicture.oGdPictureImaging.CreateAnchorTemplate(Id_TemplatePassportA5Invertido, oClassPlantillas_Pasaportes.m_AnchorLeft, oClassPlantillas_Pasaportes.m_AnchorTop, oClassPlantillas_Pasaportes.m_AnchorWidth, oClassPlantillas_Pasaportes.m_AnchorHeight)
                If Id_AnchorTemplatePassportA5Invertido = 0 Then
                    Res_.Codigo = EResultado.OMR
                    Res_.Texto = "Error al Crear Zona OMR en Plantilla Pasaportes en CrearAnchorTemplatePaspportA5Invertido"
                End If
            End If
        Catch ex As Exception
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al Crear Zona OMR en Plantilla Pasaportes en CrearAnchorTemplatePaspportA6"
        End Try
        Return Res_
    End Function
    ''' <summary>
    ''' Inverted A6 variant, cutting the rectangle (1353, 141, 57×33) from
    ''' PassportTemplateA6InvertedImages.bin.
    ''' </summary>
    Public Function CrearAnchorTemplatePaspportA6Invertido() As Resultado
        Dim Res_ As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            Res_ = CargarPlantillaId_TemplatePassPort(Id_TemplatePassportA6Invertido, "PassportTemplateA6InvertedImages.bin")
            If Res_.Codigo <> EResultado.Correcto Then Return Res_

            Dim oClassPlantillas_Pasaportes As New Class_ZonasPlantillasPasaporteA6Invertidas
            If Id_AnchorTemplatePassportA6Invertido = 0 Then
                Id_AnchorTemplatePassportA6Invertido = ModComponenteGdPicture.oGdPictureImaging.CreateAnchorTemplate(Id_TemplatePassportA6Invertido, oClassPlantillas_Pasaportes.m_AnchorLeft, oClassPlantillas_Pasaportes.m_AnchorTop, oClassPlantillas_Pasaportes.m_AnchorWidth, oClassPlantillas_Pasaportes.m_AnchorHeight)
                If Id_AnchorTemplatePassportA6Invertido = 0 Then
                    Res_.Codigo = EResultado.OMR
                    Res_.Texto = "Error al Crear Zona OMR en Plantilla Pasaportes en CrearAnchorTemplatePaspportA6Invertido"
                End If
            End If
        Catch ex As Exception
            Res_.Codigo = EResultado.OMR
            Res_.Texto = "Error al Crear Zona OMR en Plantilla Pasaportes en CrearAnchorTemplatePaspportA6"
        End Try
        Return Res_
    End Function
    ''' <summary>
    ''' Frees the A5 anchor template and template image. The module fields are reset to 0 so
    ''' they can be loaded and built again.
    ''' </summary>
    Public Sub LiberarIDTemplatePassportA5()
        ' The anchor is deleted before the image it was cut from, and only when one exists.
        If Id_AnchorTemplatePassportA5 <> 0 Then
            ModComponenteGdPicture.oGdPictureImaging.DeleteAnchorTemplate(Id_AnchorTemplatePassportA5)
            Id_AnchorTemplatePassportA5 = 0
        End If
        ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(Id_TemplatePassportA5)
        Id_TemplatePassportA5 = 0
    End Sub
End Module
