' Turns a page bitmap into a rescaled image, optionally with border cleaning and an edge-detection
' binarisation. Each ProcessImage overload only works out a scale factor and calls DoWork. DoWork
' clones the input, runs the injected ILimpiarBordes at factor 1, then either scales directly or
' first runs Preparar (pre-filter, grayscale, Sobel, invert, threshold) and scales the result.
' Intermediate bitmaps are disposed inside DoWork; the scaled bitmap in the returned
' PreparedImageInfo is passed to BitmapPreparado before it is returned.
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Operaciones
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports AForge.Imaging
Imports AForge.Imaging.Filters

Public Class ClsPrepararImagen
    Implements Interfaces.Operaciones.IPrepararImagen

#Region "Eventos"
    ''' <summary>
    ''' Raised synchronously at the end of DoWork, after the intermediates are disposed, with the
    ''' same PreparedImageInfo the caller receives.
    ''' </summary>
    Public Event BitmapPreparado(ByVal pii As PreparedImageInfo) Implements IPrepararImagen.BitmapPreparado
#End Region

#Region "Entradas"
    Private _conf As Configuracion.PrepararImagen = Nothing
    ''' <summary>
    ''' Used only when _conf.LimpiarBordes is set; because it is called with factor 1, its band
    ''' widths count pixels of the unscaled clone.
    ''' </summary>
    Private _objLimpiarBordes As ILimpiarBordes = Nothing
    Private _utlBitmap As IUtlBitmap = ImageUtilitiesFactory.NewUtlBitmap

    Public Sub New(ByVal conf As Configuracion.PrepararImagen, ByVal objLimpiarBordes As ILimpiarBordes)
        _conf = conf
        _objLimpiarBordes = objLimpiarBordes
    End Sub

    Public ReadOnly Property ObjLimpiarBordes As ILimpiarBordes Implements IPrepararImagen.ObjLimpiarBordes
        Get
            Return _objLimpiarBordes
        End Get
    End Property
#End Region

#Region " ProcessImage "
    Public Function ProcessImage(ByVal bmp As System.Drawing.Bitmap) As PreparedImageInfo Implements IPrepararImagen.ProcessImage
        ' False binds to the Boolean overload, so the target resolution comes from
        ' DpiImagenPreparada.
        Return ProcessImage(bmp, False)
    End Function

    Public Function ProcessImage(ByVal bmp As System.Drawing.Bitmap, ByVal dpiSalida As Integer) As PreparedImageInfo Implements IPrepararImagen.ProcessImage
        Return ProcessImage(bmp, dpiSalida, False)
    End Function

    Private Function DoWork(ByVal bmp As System.Drawing.Bitmap, ByVal factorEscala As Single, ByVal doNotApplyFilters As Boolean) As PreparedImageInfo
        Dim piis As New PreparedImageInfo

        piis.FactorEscala = factorEscala

        'Proceso...
        Using bmpTemp As Bitmap = _utlBitmap.ClonarConvertirPixelFormat(bmp)
            Dim bmpBase As Bitmap = Nothing
            Dim bmpSinBordes As Bitmap = Nothing
            ' bmpBase only aliases bmpTemp or bmpSinBordes and is never disposed itself; the
            ' Using disposes bmpTemp and bmpSinBordes is disposed below.
            bmpBase = bmpTemp

            'Limpiar bordes
            If _conf.LimpiarBordes Then
                ' Cleaning runs before scaling, at factor 1.0, so the border widths apply to the
                ' clone at its original resolution.
                bmpSinBordes = _objLimpiarBordes.LimpiarBordes(bmpTemp, 1.0!)
                bmpBase = bmpSinBordes
            End If


            ' Preparar writes into the bitmap it receives; bmpBase comes from
            ' ClonarConvertirPixelFormat or LimpiarBordes, never directly from the caller's
            ' argument.
            If doNotApplyFilters Then
                ' Without filters the clone or cleaned bitmap is only resized; its pixel format
                ' and content stay as produced.
                piis.Bitmap = Escalar(bmpBase, factorEscala)
            Else
                'Aplica los filtros
                Dim bmpFiltrado As Bitmap = Preparar(bmpBase)

                'Redimensiona
                piis.Bitmap = Escalar(bmpFiltrado, factorEscala)
                ' Escalar returns a new bitmap, so the filtered intermediate can be released here.
                bmpFiltrado.Dispose()
            End If

            If (bmpSinBordes IsNot Nothing) Then
                bmpSinBordes.Dispose()
            End If
        End Using

        'Disparo el evento
        RaiseEvent BitmapPreparado(piis)

        Return piis
    End Function

    Private Function Escalar(ByVal bmp As Bitmap, ByVal factorEscala As Single) As Bitmap
        ' Both axes use the one factor. Example: a 2000 x 2800 page at 200 dpi scaled by 1.5
        ' becomes 3000 x 4200 at 300 dpi, so the physical size stays the same.
        Dim w As Integer = CInt(bmp.Width * factorEscala)
        Dim h As Integer = CInt(bmp.Height * factorEscala)

        Dim objResize As Filters.ResizeNearestNeighbor = New Filters.ResizeNearestNeighbor(w, h)

        Dim bmpOut As Bitmap = objResize.Apply(bmp)

        Dim horRes As Single = bmp.HorizontalResolution * factorEscala
        Dim verRes As Single = bmp.VerticalResolution * factorEscala
        bmpOut.SetResolution(horRes, verRes)

        Return bmpOut
    End Function

    Private Function Preparar(ByVal bmp As System.Drawing.Bitmap) As Bitmap
        Dim bmpOut As Bitmap = Nothing

        Dim bmpTemp As Bitmap = bmp
        ' ReadWrite is required because AplicarFiltroPrevio changes the locked pixels in place.
        Dim bmpData As BitmapData = bmpTemp.LockBits(New Rectangle(0, 0, bmpTemp.Width, bmpTemp.Height), ImageLockMode.ReadWrite, bmpTemp.PixelFormat)
        Try

            Dim uImg As New UnmanagedImage(bmpData)
            'Aplicamos los filtros
            AplicarFiltroPrevio(uImg)

            'Si no está en 8bppIndexed la llevamos
            Dim uImgGris As UnmanagedImage = Nothing
            ' AForge's SobelEdgeDetector accepts only 8-bit grayscale, so other formats are
            ' converted first; the BT709 filter returns a new image that must be disposed
            ' separately.
            If uImg.PixelFormat <> PixelFormat.Format8bppIndexed Then
                'Llevamos la imagen a escala de grises
                Dim grayscaleFilter As Grayscale = Grayscale.CommonAlgorithms.BT709
                uImgGris = grayscaleFilter.Apply(uImg)
            Else
                uImgGris = uImg
            End If

            ' Sobel marks edges bright on dark, Invert turns them dark on white, and Threshold
            ' sets values at or above _conf.Threshold to 255 and the rest to 0. Example: threshold
            ' 200, an edge of strength 100 inverts to 155 and becomes black; a flat area at 0
            ' inverts to 255 and stays white.
            AplicarFiltros(uImgGris)

            bmpOut = uImgGris.ToManagedImage
            ' The copy keeps the input's resolution, which Escalar scales and later steps read.
            bmpOut.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)

            ' When the input was already 8bpp indexed, uImgGris is uImg, so it is disposed only
            ' once.
            If uImgGris IsNot uImg Then
                uImgGris.Dispose()
            End If
            ' uImg is disposed before UnlockBits runs in Finally, so the unmanaged view never
            ' outlives the lock.
            uImg.Dispose()
        Catch ex As Exception
            Throw
        Finally
            bmpTemp.UnlockBits(bmpData)
        End Try

        GC.Collect()

        Return bmpOut
    End Function

    Private Function AñadirBordes(ByVal currentBitmap As Bitmap, ByVal intNumPixelsBorde As Integer) As Bitmap
        Dim resultBmp As Bitmap = New Bitmap(currentBitmap.Width + 2 * intNumPixelsBorde, currentBitmap.Height + 2 * intNumPixelsBorde)

        Using gr As Graphics = Graphics.FromImage(resultBmp)
            gr.Clear(Color.White)
            gr.DrawImage(currentBitmap, intNumPixelsBorde, intNumPixelsBorde, currentBitmap.Width, currentBitmap.Height)
        End Using

        resultBmp.SetResolution(currentBitmap.HorizontalResolution, currentBitmap.VerticalResolution)

        Return resultBmp

    End Function

    Private Sub AplicarFiltroPrevio(ByVal imgInicial As UnmanagedImage)

        ' A FiltroPrevio value without a case leaves the image unchanged; each filter runs in
        ' place before the grayscale conversion, on the clone's pixel format.
        Select Case _conf.FiltroPrevio
            Case Configuracion.PrepararImagen.FiltroPrevioEnum.Mean
                Dim filtro As New Mean
                filtro.ApplyInPlace(imgInicial)
            Case Configuracion.PrepararImagen.FiltroPrevioEnum.Median
                Dim filtro As New Median
                filtro.ApplyInPlace(imgInicial)
            Case Configuracion.PrepararImagen.FiltroPrevioEnum.Sharpen
                Dim filtro As New Sharpen
                filtro.ApplyInPlace(imgInicial)
            Case Configuracion.PrepararImagen.FiltroPrevioEnum.HistogramEqualization
                Dim filtro As New HistogramEqualization()
                filtro.ApplyInPlace(imgInicial)
            Case Configuracion.PrepararImagen.FiltroPrevioEnum.Edges
                Dim filtro As New Edges
                filtro.ApplyInPlace(imgInicial)
        End Select
    End Sub

    Private Sub AplicarFiltros(ByVal img As UnmanagedImage)
        Dim objSobel As New SobelEdgeDetector
        objSobel.ApplyInPlace(img)

        Dim objInvert As New Invert
        objInvert.ApplyInPlace(img)

        Dim filter As New Threshold(_conf.Threshold)
        filter.ApplyInPlace(img)
    End Sub
#End Region

    ''' <summary>
    ''' Prepares the image: dimensions, converts to grayscale, applies filters.
    ''' </summary>
    ''' <param name="bmp">Original full-page or partial segment extracted-sized bitmap.</param>
    ''' <param name="doNotApplyFilters">Only changes in DPI are done.</param>
    Public Function ProcessImage(ByVal bmp As System.Drawing.Bitmap, ByVal doNotApplyFilters As Boolean) As PreparedImageInfo Implements IPrepararImagen.ProcessImage
        ' Only the vertical resolution sets the factor for both axes. Example: DpiImagenPreparada
        ' 300 on a 200 dpi scan gives 1.5.
        Dim factorEscala As Single = _conf.DpiImagenPreparada / bmp.VerticalResolution

        Return DoWork(bmp, factorEscala, doNotApplyFilters)
    End Function

    Public Function ProcessImage(ByVal bmp As System.Drawing.Bitmap, ByVal dpiSalida As Integer, ByVal doNotApplyFilters As Boolean) As PreparedImageInfo Implements IPrepararImagen.ProcessImage
        ' Dividing an Integer by a Single yields a Single factor; dpiSalida 200 on a 400 dpi scan
        ' gives 0.5, halving both dimensions.
        Dim factorEscala As Single = dpiSalida / bmp.VerticalResolution

        Return DoWork(bmp, factorEscala, doNotApplyFilters)
    End Function

    ''' <summary>
    ''' The factor is used as given, without reference to the bitmap's resolution.
    ''' </summary>
    Public Function ProcessImage(ByVal bmp As System.Drawing.Bitmap, ByVal factorEscala As Single, ByVal doNotApplyFilters As Boolean) As PreparedImageInfo Implements IPrepararImagen.ProcessImage
        Return DoWork(bmp, factorEscala, doNotApplyFilters)
    End Function

    Public Function ProcessImage(ByVal bmp As System.Drawing.Bitmap, ByVal factorEscala As Single) As PreparedImageInfo Implements IPrepararImagen.ProcessImage
        Return DoWork(bmp, factorEscala, False)
    End Function
End Class
