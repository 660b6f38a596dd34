' Writes identity-document images to PDF through GdPicture9, either as one page per side or as a
' single page with front and back joined side by side. Each public entry point copies its
' arguments into fields and then calls a private worker. An instance therefore holds only the
' state of its latest call and should not serve two exports at once. The result is the output
' path, or an empty string when no path was given or a step threw. Image IDs created here are
' released here, while the caller's ImageID is read but never released.
Imports Lorvivex.DigiIdentidad.Core.ComponenteGdPicture

Public Class DocumentoIdentidadPDFHelper

    Private _DocDI As obmezaDocumentoIdentidad
    Private _ImageID As Integer
    Private _NombreDocumento As String

    Private AnchoInches As Single
    Private AltoInches As Single

    Public Function ExportarPDFActualDocument(DocDI As obmezaDocumentoIdentidad, FullPath As String, ImageID As Integer) As String
        _DocDI = DocDI
        _NombreDocumento = FullPath
        _ImageID = ImageID
        Return ExportarDNIToPDF()
    End Function

    Public Function ExportarPDFUnaPagina(DocDI As obmezaDocumentoIdentidad, FullPath As String, ImageID As Integer) As String
        _DocDI = DocDI
        _NombreDocumento = FullPath
        _ImageID = ImageID
        Return UnirAnversoReversoHorizontalPDF()
    End Function

    Private Function ExportarDNIToPDF() As String
        Dim NombreArchivo As String = String.Empty

        Dim ImageIDReverso As Integer = 0

        Dim oGDPicPDF As New GdPicture9.GdPicturePDF  'Objeto de Documento PDF
        Try
            If String.IsNullOrEmpty(_NombreDocumento) Then Return String.Empty
            NombreArchivo = _NombreDocumento

            oGDPicPDF.NewPDF()
            oGDPicPDF.SetCompressionForColorImage(GdPicture9.PdfCompression.PdfCompressionJPEG)
            oGDPicPDF.SetJpegQuality(80)
            oGDPicPDF.AddImageFromGdPictureImage(_ImageID, False, True)
            If Not String.IsNullOrEmpty(_DocDI.RutaImagenReverso) Then
                'Se crea y lee información de la Segunda página = CARA B
                ImageIDReverso = oGdPictureImaging.CreateGdPictureImageFromFile(_DocDI.RutaImagenReverso)
                ' The back image is released as soon as its page is added, and its ID is reset to
                ' 0 so the Catch block does not release it a second time.
                oGDPicPDF.AddImageFromGdPictureImage(ImageIDReverso, False, True)
                ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageIDReverso)
                ImageIDReverso = 0
            End If
            oGDPicPDF.SaveToFile(NombreArchivo)
            oGDPicPDF.CloseDocument()
        Catch ex As Exception
            NombreArchivo = ""
            ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageIDReverso)
            oGDPicPDF.CloseDocument()
        End Try

        Return NombreArchivo
    End Function

    ''' <summary>
    ''' Returns a new image that the caller must release. The back image loaded here is released
    ''' before returning.
    ''' </summary>
    Private Function UnirAnversoReversoHorizontal() As Integer
        Dim NUevaImagenID As Integer = 0
        Dim ImagenReverso As Integer = oGdPictureImaging.CreateGdPictureImageFromFile(_DocDI.RutaImagenReverso)

        ' The canvas is twice the front width plus a 50-pixel gap, at the front's height and bit
        ' depth, on a white background. For example, a 1000x640 front gives a 2050x640 canvas with
        ' the back drawn from x = 1050. The canvas height comes from the front alone.
        Dim image1Width As Integer = oGdPictureImaging.GetWidth(_ImageID) * 2 + 50
        Dim image1Height As Integer = oGdPictureImaging.GetHeight(_ImageID)
        Dim myBitDepth As Short = CShort(oGdPictureImaging.GetBitDepth(_ImageID))

        NUevaImagenID = oGdPictureImaging.CreateNewGdPictureImage(image1Width, image1Height,
                                                                  myBitDepth, oGdPictureImaging.ARGB(255, 255, 255, 255))

        oGdPictureImaging.DrawGdPictureImage(_ImageID, NUevaImagenID, 0, 0, oGdPictureImaging.GetWidth(_ImageID), oGdPictureImaging.GetHeight(_ImageID), Drawing2D.InterpolationMode.HighQualityBicubic)
        oGdPictureImaging.DrawGdPictureImage(ImagenReverso, NUevaImagenID, oGdPictureImaging.GetWidth(_ImageID) + 50, 0, oGdPictureImaging.GetWidth(ImagenReverso), oGdPictureImaging.GetHeight(ImagenReverso), Drawing2D.InterpolationMode.HighQualityBicubic)

        AnchoInches = oGdPictureImaging.GetWidthInches(_ImageID) * 2
        AltoInches = oGdPictureImaging.GetHeightInches(_ImageID)
        oGdPictureImaging.ReleaseGdPictureImage(ImagenReverso)
        Return NUevaImagenID
    End Function

    Private Function UnirAnversoReversoHorizontalPDF() As String
        Dim NombrePDF As String = String.Empty
        Dim UnaPaginaImageID As Integer = 0

        Try
            ' Without a back image, the single page is loaded from RutaImagenAnverso rather than
            ' taken from the caller's ImageID.
            If Not String.IsNullOrEmpty(_DocDI.RutaImagenReverso) Then
                UnaPaginaImageID = UnirAnversoReversoHorizontal()
            Else
                UnaPaginaImageID = ModComponenteGdPicture.oGdPictureImaging.CreateGdPictureImageFromFile(_DocDI.RutaImagenAnverso)
            End If
            NombrePDF = ExportarDNIToPDFUnaPagina(UnaPaginaImageID)
            ' ExportarDNIToPDFUnaPagina releases the image on every path, so the ID is zeroed to
            ' keep the release below from repeating it. If an exception occurred earlier, that
            ' release frees the image created here.
            UnaPaginaImageID = 0
        Catch ex As Exception
            NombrePDF = ""
        End Try

        ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(UnaPaginaImageID)

        Return NombrePDF
    End Function

    ''' <summary>
    ''' Takes ownership of ImageUnida: it is released on an empty path, after a successful save, and
    ''' in the Catch block.
    ''' </summary>
    Private Function ExportarDNIToPDFUnaPagina(ImageUnida As Integer) As String
        Dim NombreArchivo As String = String.Empty
        Dim oGDPicPDF As New GdPicture9.GdPicturePDF  'Objeto de Documento PDF
        Try
            If String.IsNullOrEmpty(_NombreDocumento) Then
                ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageUnida)
                Return String.Empty
            End If
            NombreArchivo = _NombreDocumento

            oGDPicPDF.NewPDF()
            oGDPicPDF.SetCompressionForColorImage(GdPicture9.PdfCompression.PdfCompressionJPEG)
            oGDPicPDF.SetJpegQuality(80)
            oGDPicPDF.AddImageFromGdPictureImage(ImageUnida, False, True)
            oGDPicPDF.SaveToFile(NombreArchivo)
            oGDPicPDF.CloseDocument()

            ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageUnida)
        Catch ex As Exception
            NombreArchivo = ""
            ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ImageUnida)
            oGDPicPDF.CloseDocument()
        End Try

        Return NombreArchivo
    End Function


End Class
