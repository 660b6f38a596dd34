Imports Lorvivex.DigiIdentidad.OMR.Acuses

''' <summary>
''' Reads a delivery receipt (acuse de recibo) into a document: the receipt model named by its Id,
''' filled by the OMR of the image, becomes the document's ResultadoAcuseRecibo.
''' </summary>
Friend Class ProcesadorDeAcusesRecibo

    ''' <summary>
    ''' Correcto when the OMR read the image; OMR with the reason when the model does not exist or
    ''' the reading failed. The caller keeps the image handle.
    ''' </summary>
    Public Function Procesar(ByVal Documento As IntnDocumentoIdentidad, ByVal ImageID As Integer, ByVal IdModelo As String) As Resultado
        Dim resultado As New Resultado With {.Codigo = EResultado.Correcto}
        Try
            Dim omr As New Lorvivex.DigiIdentidad.OMR.Acuses.OMR(ModComponenteGdPicture.oGdPictureImaging)
            Dim modelo As AcuseRecibo = omr.LoadModels().FirstOrDefault(Function(m) m.Id = IdModelo)
            If modelo Is Nothing Then
                resultado.Codigo = EResultado.OMR
                resultado.Texto = "No existe el modelo de acuse de recibo " & IdModelo
                Return resultado
            End If

            Documento.TipoDeDocumento = ntnTipoDocumento.AcuseRecibo
            Documento.ResultadoAcuseRecibo = modelo
            If Not omr.DoOMR(ImageID, modelo) Then
                resultado.Codigo = EResultado.OMR
                resultado.Texto = modelo.LastErrorMessage
            End If
        Catch ex As Exception
            SimpleLog.Log(ex.ToString, False)
            resultado.Codigo = EResultado.OMR
            resultado.Texto = ex.Message
        End Try
        Return resultado
    End Function

End Class

''' <summary>
''' Tells which receipt model a scanned receipt is.
''' </summary>
Friend Class DetectorModeloAcuseRecibo

    ''' <summary>
    ''' The Id of the first known model whose boxes and barcode the OMR finds on the document's
    ''' front image, or an empty string when none fits.
    ''' </summary>
    Public Function DetectarModelo(ByVal Documento As IntnDocumentoIdentidad) As String
        Dim omr As New Lorvivex.DigiIdentidad.OMR.Acuses.OMR(ModComponenteGdPicture.oGdPictureImaging)
        Dim imagen As Integer = ModComponenteGdPicture.oGdPictureImaging.CreateGdPictureImageFromFile(Documento.RutaImagenAnverso)
        If imagen = 0 Then Return String.Empty
        Try
            For Each modelo As AcuseRecibo In omr.LoadModels()
                Try
                    If omr.DoOMR(imagen, modelo, True) Then Return modelo.Id
                Catch ex As Exception
                    SimpleLog.Log(ex.Message, False)
                End Try
            Next
        Finally
            ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(imagen)
        End Try
        Return String.Empty
    End Function

End Class
