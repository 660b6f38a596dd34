Imports GdPicture9

Module ModVerificarImagen

    ''' <summary>
    ''' Checks that an image handle names an image the imaging component holds: Correcto when it
    ''' does, ErrorImagen with the reason when the handle is not above zero or the component
    ''' cannot read the image.
    ''' </summary>
    Friend Function VerificarImageID(ByVal ImageID As Integer) As Resultado
        Dim resultado As New Resultado With {.Codigo = EResultado.Correcto}
        If ImageID <= 0 Then
            resultado.Codigo = EResultado.ErrorImagen
            resultado.Texto = "Identificador de imagen no válido: " & ImageID
            Return resultado
        End If
        ModComponenteGdPicture.oGdPictureImaging.GetWidth(ImageID)
        If ModComponenteGdPicture.oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then
            resultado.Codigo = EResultado.ErrorImagen
            resultado.Texto = "No se puede leer la imagen " & ImageID & ": " & ModComponenteGdPicture.oGdPictureImaging.GetStat().ToString()
        End If
        Return resultado
    End Function

End Module
