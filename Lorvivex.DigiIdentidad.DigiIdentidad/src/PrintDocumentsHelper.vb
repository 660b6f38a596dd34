' Lays out identity document images on A4 PDF pages measured in inches and prints them through
' GdPicture. There are two paths. In a batch session, IniciarProcesoImpresion creates the shared
' PDF and cursor, AnadirDocumentoAImpresion appends documents one by one, and ImprimirDocumentos()
' prints and closes. The list overload builds, prints and closes its own PDF in one call. Both
' paths place images through anadirImagen, after UnirAnversoReversoHorizontal has merged front and
' back side by side.
Imports System.Drawing.Printing
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Repositorio

Imports System.Globalization

Public Class PrintDocumentsHelper
    Private oGdPictureImaging As New GdPicture9.GdPictureImaging
    ''' <summary>
    ''' Page size is in inches (8.27 by 11.69, A4). The margin and gap are also in inches, matching
    ''' the unit set on each PDF.
    ''' </summary>
    Private Const anchoPagina As Single = 8.27F
    Private Const altoPagina As Single = 11.69F
    Private Const margenPulgadas As Single = 0.8F
    Private Const distanciaEntreImagenesPulgadas As Single = 0.8F
    Private documentoPDF As GdPicture9.GdPicturePDF
    Private ptoX As Single
    Private ptoY As Single
    ''' <summary>
    ''' Counts documents added since the session started; ImprimirDocumentos prints only when this
    ''' is above zero.
    ''' </summary>
    Private documentosAnadidos As Integer = 0
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Must run before AnadirDocumentoAImpresion, which writes into the PDF created here. It also
    ''' resets the cursor and counter, so calling it again starts a fresh batch.
    ''' </summary>
    Public Sub IniciarProcesoImpresion()

        documentoPDF = New GdPicture9.GdPicturePDF
        ptoX = margenPulgadas
        ptoY = margenPulgadas
        documentosAnadidos = 0

        documentoPDF.NewPDF()

        documentoPDF.SetOrigin(GdPicture9.PdfOrigin.PdfOriginTopLeft)
        documentoPDF.SetMeasurementUnit(GdPicture9.PdfMeasurementUnit.PdfMeasurementUnitInch)
        documentoPDF.NewPage(anchoPagina, altoPagina)

    End Sub

    ''' <summary>
    ''' Each image is loaded, copied into the PDF by anadirImagen and then released. ptoY advances
    ''' by reference for the next document.
    ''' </summary>
    Public Sub AnadirDocumentoAImpresion(doc As IntnDocumentoIdentidad)

        If Not String.IsNullOrEmpty(doc.RutaImagenReverso) Then
            Dim pidUnir = UnirAnversoReversoHorizontal(doc.RutaImagenAnverso, doc.RutaImagenReverso)
            anadirImagen(pidUnir, documentoPDF, ptoX, ptoY)
            oGdPictureImaging.ReleaseGdPictureImage(pidUnir)
        Else
            Dim idaImprimir = oGdPictureImaging.CreateGdPictureImageFromFile(doc.RutaImagenAnverso)
            anadirImagen(idaImprimir, documentoPDF, ptoX, ptoY)
            oGdPictureImaging.ReleaseGdPictureImage(idaImprimir)
        End If
        documentosAnadidos += 1

    End Sub

    ''' <summary>
    ''' The document is closed and the counter reset even when nothing printed, so a new
    ''' IniciarProcesoImpresion is needed before the next batch.
    ''' </summary>
    Public Sub ImprimirDocumentos()

        If documentosAnadidos > 0 Then
            documentoPDF.PrintSetFromToPage(0, documentoPDF.GetPageCount)
            documentoPDF.PrintSetDocumentName("NexoEscan.Identidad Lote " + DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture))
            documentoPDF.Print()
        End If
        documentoPDF.CloseDocument()
        documentosAnadidos = 0
    End Sub


    Private Sub anadirImagen(imagenId As Integer, ByRef oPDF As GdPicture9.GdPicturePDF, pX As Single, ByRef pY As Single)

        Dim anchoInches As Single = CSng(oGdPictureImaging.GetWidthInches(imagenId))
        Dim altoInches As Single = CSng(oGdPictureImaging.GetHeightInches(imagenId))
        Dim pidPDF As String
        Dim coordY As Single

        Dim lcHorzRe As Single = oGdPictureImaging.GetHorizontalResolution(imagenId)
        Dim lcVertRe As Single = oGdPictureImaging.GetVerticalResolution(imagenId)
        ' 6.67 inches is the page width minus both margins (8.27 - 2 * 0.8). Wider images are
        ' resized to that width, and the original resolution is restored before the inch sizes are
        ' re-read.
        If anchoInches > 6.6700006F Then
            oGdPictureImaging.ResizeWidthRatio(imagenId, CInt(6.6700006F * lcHorzRe), System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic)
            oGdPictureImaging.SetHorizontalResolution(imagenId, lcHorzRe)
            oGdPictureImaging.SetVerticalResolution(imagenId, lcVertRe)
            anchoInches = CSng(oGdPictureImaging.GetWidthInches(imagenId))
            altoInches = CSng(oGdPictureImaging.GetHeightInches(imagenId))
        End If


        ' Checks the room left below pY, less two gaps. For the first image pY is 0.8, so up to
        ' 11.69 - 0.8 - 1.6 = 9.29 inches fit. Otherwise a new page starts and the cursor restarts
        ' one gap from the top.
        If altoInches <= altoPagina - pY - (2 * distanciaEntreImagenesPulgadas) Then

            pidPDF = oPDF.AddImageFromGdPictureImage(imagenId, False, False)
            coordY = pY + altoInches
            oPDF.DrawImage(pidPDF, pX, coordY, anchoInches, altoInches)

            pY = pY + (altoInches + distanciaEntreImagenesPulgadas)
        Else
            oPDF.NewPage(anchoPagina, altoPagina)
            pY = distanciaEntreImagenesPulgadas
            pidPDF = oPDF.AddImageFromGdPictureImage(imagenId, False, False)
            coordY = pY + altoInches
            oPDF.DrawImage(pidPDF, pX, coordY, anchoInches, altoInches)

            pY = pY + (altoInches + distanciaEntreImagenesPulgadas)
        End If
    End Sub
    ''' <summary>
    ''' A null or empty list returns at once. The PDF and cursor here are locals, so the batch
    ''' session fields are left untouched.
    ''' </summary>
    Public Sub ImprimirDocumentos(ByVal listaDocumentos As List(Of IntnDocumentoIdentidad))

        If listaDocumentos Is Nothing OrElse listaDocumentos.Count <= 0 Then
            Return
        End If

        Dim documentoPDF As New GdPicture9.GdPicturePDF
        Dim ptoX As Single = margenPulgadas
        Dim ptoY As Single = margenPulgadas

        'Crear un nuevo documento PDF 
        documentoPDF.NewPDF()

        documentoPDF.SetOrigin(GdPicture9.PdfOrigin.PdfOriginTopLeft)
        documentoPDF.SetMeasurementUnit(GdPicture9.PdfMeasurementUnit.PdfMeasurementUnitInch)
        documentoPDF.NewPage(anchoPagina, altoPagina)

        Dim id As Integer

        For Each img As IntnDocumentoIdentidad In listaDocumentos

            If Not String.IsNullOrEmpty(img.RutaImagenReverso) Then
                id = UnirAnversoReversoHorizontal(img.RutaImagenAnverso, img.RutaImagenReverso)
                anadirImagen(id, documentoPDF, ptoX, ptoY)
                oGdPictureImaging.ReleaseGdPictureImage(id)
            Else
                id = oGdPictureImaging.CreateGdPictureImageFromFile(img.RutaImagenAnverso)
                anadirImagen(id, documentoPDF, ptoX, ptoY)
                oGdPictureImaging.ReleaseGdPictureImage(id)
            End If
        Next

        documentoPDF.PrintSetFromToPage(0, documentoPDF.GetPageCount)
        documentoPDF.Print()
        documentoPDF.CloseDocument()

    End Sub


    ''' <summary>
    ''' Builds a white canvas sized from the front image alone: twice its pixel width plus a
    ''' 50-pixel gap, by its height. For a 1000 by 630 front, the canvas is 2050 by 630 and the back
    ''' is drawn at x = 1050. Both sources are released here; the caller must release the returned
    ''' id.
    ''' </summary>
    Private Function UnirAnversoReversoHorizontal(PathAnverso As String, PathReverso As String) As Integer

        Dim retValue As Integer = 0

        Dim ImageIdAnverso, ImageIdReverso As Integer
        ImageIdAnverso = oGdPictureImaging.CreateGdPictureImageFromFile(PathAnverso)
        ImageIdReverso = oGdPictureImaging.CreateGdPictureImageFromFile(PathReverso)

        Dim lcHorzRe As Single = oGdPictureImaging.GetHorizontalResolution(ImageIdAnverso)
        Dim lcVertRe As Single = oGdPictureImaging.GetVerticalResolution(ImageIdAnverso)

        Dim TotalWidth As Integer = oGdPictureImaging.GetWidth(ImageIdAnverso) * 2 + 50
        Dim TotalHeight As Integer = oGdPictureImaging.GetHeight(ImageIdAnverso)

        Dim IBitDepth As Short = oGdPictureImaging.GetBitDepth(ImageIdAnverso)

        retValue = oGdPictureImaging.CreateNewGdPictureImage(TotalWidth, TotalHeight, IBitDepth, oGdPictureImaging.ARGB(255, 255, 255, 255))

        oGdPictureImaging.SetHorizontalResolution(retValue, lcHorzRe)
        oGdPictureImaging.SetVerticalResolution(retValue, lcVertRe)

        oGdPictureImaging.DrawGdPictureImage(ImageIdAnverso, retValue, 0, 0, oGdPictureImaging.GetWidth(ImageIdAnverso), oGdPictureImaging.GetHeight(ImageIdAnverso), Drawing2D.InterpolationMode.HighQualityBicubic)
        oGdPictureImaging.DrawGdPictureImage(ImageIdReverso, retValue, oGdPictureImaging.GetWidth(ImageIdAnverso) + 50, 0, oGdPictureImaging.GetWidth(ImageIdReverso), oGdPictureImaging.GetHeight(ImageIdReverso), Drawing2D.InterpolationMode.HighQualityBicubic)

        oGdPictureImaging.ReleaseGdPictureImage(ImageIdAnverso)
        oGdPictureImaging.ReleaseGdPictureImage(ImageIdReverso)

        Return retValue
    End Function

End Class
