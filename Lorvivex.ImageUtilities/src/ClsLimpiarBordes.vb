' Finds non-white pixels in narrow bands along the four image edges and paints them white, but
' only in rows or columns where the strip just inside that band is mostly white.
' ObtenerPuntos2Borrar on an UnmanagedImage checks that the image is large enough, then
' concatenates the points from four private scans. Each scan tests an inner segment per row or
' column and, when its white ratio reaches CoefUmbralSimilitud, lists the non-white pixels of the
' outer band. LimpiarBordes clones the image and paints those points white, so the input is left
' unchanged. The Bitmap overloads lock the bitmap, wrap it as an UnmanagedImage, delegate and
' unlock in Finally.
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Operaciones
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports AForge.Imaging
Imports System.Drawing.Imaging
Imports System.Collections.Generic
Imports AForge
Imports AForge.Imaging.Filters
Imports System.Drawing

Public Class ClsLimpiarBordes
    Implements Interfaces.Operaciones.ILimpiarBordes

#Region "Entradas"
    ''' <summary>
    ''' Band width, segment length and coefficients read by every scan; set once in the constructor
    ''' and exposed through Configuracion.
    ''' </summary>
    Private _conf As LimpiezaDeBordes
    ''' <summary>
    ''' Supplies EsBlanco, the single white test used both for counting the inner segment and for
    ''' choosing which band pixels to erase.
    ''' </summary>
    Private _utlPixels As IUtlPixels = ImageUtilitiesFactory.NewUtlPixels
    Public Sub New(ByVal conf As LimpiezaDeBordes)
        _conf = conf
    End Sub

    Public ReadOnly Property Configuracion As LimpiezaDeBordes Implements ILimpiarBordes.Configuracion
        Get
            Return _conf
        End Get
    End Property
#End Region

#Region " Limpiar bordes "
    ''' <summary>
    ''' Returns a new bitmap and only reads the input. The locked data must stay locked while uImg
    ''' and the cleaned image are in use, so UnlockBits runs in Finally after both Using blocks have
    ''' ended, including when a scan throws.
    ''' </summary>
    Public Function LimpiarBordes(ByVal bmp As System.Drawing.Bitmap, ByVal factorEscala As Single) As Bitmap Implements ILimpiarBordes.LimpiarBordes
        Dim bmpOut As Bitmap = Nothing

        Dim bmpData As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, bmp.PixelFormat)
        Try
            Using uImg As New UnmanagedImage(bmpData)
                Using imgLimpia As UnmanagedImage = LimpiarBordes(uImg, factorEscala)
                    ' ToManagedImage copies the cleaned pixels into a managed bitmap, which is why
                    ' the result survives the disposal of imgLimpia.
                    bmpOut = imgLimpia.ToManagedImage
                End Using
            End Using
        Catch ex As Exception
            Throw
        Finally
            bmp.UnlockBits(bmpData)
        End Try

        Return bmpOut
    End Function

    ''' <summary>
    ''' Same locking pattern as the overload above, but erases a caller-supplied list, for example
    ''' one obtained earlier from ObtenerPuntos2Borrar on an image of the same size.
    ''' </summary>
    Public Function LimpiarBordes(ByVal bmp As System.Drawing.Bitmap, ByVal listaPuntosBorrar As System.Collections.Generic.List(Of AForge.IntPoint)) As Bitmap Implements ILimpiarBordes.LimpiarBordes
        Dim bmpOut As Bitmap = Nothing

        Dim bmpData As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, bmp.PixelFormat)
        Try
            Using uImg As New UnmanagedImage(bmpData)
                Using imgLimpia As UnmanagedImage = LimpiarBordes(uImg, listaPuntosBorrar)
                    bmpOut = imgLimpia.ToManagedImage
                End Using
            End Using
        Catch ex As Exception
            Throw
        Finally
            bmp.UnlockBits(bmpData)
        End Try

        Return bmpOut
    End Function

    Public Function LimpiarBordes(ByVal img As AForge.Imaging.UnmanagedImage, ByVal factorEscala As Single) As AForge.Imaging.UnmanagedImage Implements ILimpiarBordes.LimpiarBordes
        ' Points are computed on the unmodified image before anything is painted, so an erasure in
        ' one band never influences the scan of another.
        Dim listaPuntos As List(Of IntPoint) = ObtenerPuntos2Borrar(img, factorEscala)

        'Borramos los puntos
        Return LimpiarBordes(img, listaPuntos)
    End Function

    Public Function LimpiarBordes(ByVal img As AForge.Imaging.UnmanagedImage, ByVal listaPuntosBorrar As List(Of AForge.IntPoint)) As AForge.Imaging.UnmanagedImage Implements ILimpiarBordes.LimpiarBordes
        ' Working on a clone keeps img untouched; an empty list yields an unchanged copy.
        Dim imgOut As UnmanagedImage = img.Clone

        imgOut.SetPixels(listaPuntosBorrar, System.Drawing.Color.White)
        Return imgOut
    End Function
#End Region

#Region " ObtenerPuntos2Borrar "
    Public Function ObtenerPuntos2Borrar(ByVal bmp As System.Drawing.Bitmap, ByVal factorEscala As Single) As List(Of AForge.IntPoint) Implements ILimpiarBordes.ObtenerPuntos2Borrar
        Dim listaPuntos As New List(Of IntPoint)

        Dim bmpData As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, bmp.PixelFormat)
        Try
            Using uImg As New UnmanagedImage(bmpData)
                listaPuntos = ObtenerPuntos2Borrar(uImg, factorEscala)
            End Using
        Catch ex As Exception
            Throw
        Finally
            bmp.UnlockBits(bmpData)
        End Try

        Return listaPuntos
    End Function

    Public Function ObtenerPuntos2Borrar(ByVal img As AForge.Imaging.UnmanagedImage, ByVal factorEscala As Single) As List(Of AForge.IntPoint) Implements ILimpiarBordes.ObtenerPuntos2Borrar
        Dim listaPuntosBorrar As New List(Of AForge.IntPoint)

        ' Both sides must exceed the scaled band plus segment; with non-negative widths this keeps
        ' every row and column index computed by the four scans inside the image. Example: band
        ' 10, segment 40 and factor 0.5 give 25, so a 25-pixel-wide image returns an empty list.
        ' Corner pixels can be listed by both a row scan and a column scan; painting them white
        ' twice has no extra effect.
        If img.Width > factorEscala * (_conf.AnchoBandaNegraPegadaBorde + _conf.LongitudSegmentoBlancoInterior) And img.Height > factorEscala * (_conf.AnchoBandaNegraPegadaBorde + _conf.LongitudSegmentoBlancoInterior) Then
            'Parte Izquierda
            listaPuntosBorrar.AddRange(ObtenerPuntos2BorrarIzquierda(img, factorEscala))

            'Parte superior
            listaPuntosBorrar.AddRange(ObtenerPuntos2BorrarSuperior(img, factorEscala))

            'Parte derecha
            listaPuntosBorrar.AddRange(ObtenerPuntos2BorrarDerecha(img, factorEscala))

            'Parte inferior
            listaPuntosBorrar.AddRange(ObtenerPuntos2BorrarInferior(img, factorEscala))
        End If
        Return listaPuntosBorrar
    End Function

    Private Function ObtenerPuntos2BorrarIzquierda(ByVal img As AForge.Imaging.UnmanagedImage, ByVal factorEscala As Single) As List(Of AForge.IntPoint)
        Dim listaPuntosBorrar As New List(Of AForge.IntPoint)

        Dim alto As Integer = img.Height - 1
        For i = 0 To alto
            ' CInt rounds to nearest with ties to even (2.5 becomes 2), so the tested segment
            ' p0..p1-1 can differ by a pixel from the unrounded length used as the divisor below.
            Dim p0 As Integer = CInt(_conf.AnchoBandaNegraPegadaBorde * factorEscala)
            Dim p1 As Integer = CInt((_conf.AnchoBandaNegraPegadaBorde + _conf.LongitudSegmentoBlancoInterior) * factorEscala)
            Dim numPixelsBlancos As Integer = 0
            For j = p0 To p1 - 1
                If _utlPixels.EsBlanco(img.GetPixel(j, i), _conf.CoefMinLuminosidadParaBlanco) Then
                    numPixelsBlancos += 1
                End If
            Next
            ' Ratio of white pixels in the tested segment. Example: band 10, segment 40, factor 1
            ' tests columns 10 to 49; 37 white gives 0.925, which passes a 0.9 threshold and lists
            ' every non-white pixel in columns 0 to 9 of that row. With a zero-length segment the
            ' count and divisor are both zero, the ratio is NaN and the comparison fails, so
            ' nothing is erased.
            Dim coefPB As Single = numPixelsBlancos / (_conf.LongitudSegmentoBlancoInterior * factorEscala)
            If coefPB >= _conf.CoefUmbralSimilitud Then
                'Es posible que tengamos lineas amarillas o verdes (ens agricolas) que no se han borrado
                'Las borramos
                For j = 0 To p0 - 1
                    If Not _utlPixels.EsBlanco(img.GetPixel(j, i), _conf.CoefMinLuminosidadParaBlanco) Then
                        listaPuntosBorrar.Add(New AForge.IntPoint(j, i))
                    End If
                Next
            End If
        Next

        Return listaPuntosBorrar
    End Function

    Private Function ObtenerPuntos2BorrarDerecha(ByVal img As AForge.Imaging.UnmanagedImage, ByVal factorEscala As Single) As List(Of AForge.IntPoint)
        Dim listaPuntosBorrar As New List(Of AForge.IntPoint)

        Dim alto As Integer = img.Height - 1
        For i = 0 To alto
            ' Mirror of the left scan measured from the right edge. Example: width 1000, band 10,
            ' segment 40, factor 1 tests columns 950 to 989 and, when the ratio passes, erases
            ' non-white pixels in columns 990 to 999.
            Dim p0 As Integer = CInt(img.Width - (_conf.LongitudSegmentoBlancoInterior + _conf.AnchoBandaNegraPegadaBorde) * factorEscala)
            Dim p1 As Integer = CInt(img.Width - _conf.AnchoBandaNegraPegadaBorde * factorEscala)
            Dim numPixelsBlancos As Integer = 0
            For j = p0 To p1 - 1
                If _utlPixels.EsBlanco(img.GetPixel(j, i), _conf.CoefMinLuminosidadParaBlanco) Then
                    numPixelsBlancos += 1
                End If
            Next
            Dim coefPB As Single = numPixelsBlancos / (_conf.LongitudSegmentoBlancoInterior * factorEscala)
            If coefPB >= _conf.CoefUmbralSimilitud Then
                'Es posible que tengamos lineas azules, verdes o rojas que no se han borrado
                'Las borramos
                For j = p1 To img.Width - 1
                    If Not _utlPixels.EsBlanco(img.GetPixel(j, i), _conf.CoefMinLuminosidadParaBlanco) Then
                        listaPuntosBorrar.Add(New AForge.IntPoint(j, i))
                    End If
                Next
            End If
        Next

        Return listaPuntosBorrar
    End Function

    Private Function ObtenerPuntos2BorrarInferior(ByVal img As AForge.Imaging.UnmanagedImage, ByVal factorEscala As Single) As List(Of AForge.IntPoint)
        Dim listaPuntosBorrar As New List(Of AForge.IntPoint)

        Dim ancho As Integer = img.Width - 1
        ' This scan goes column by column; the tested rows run from p0 to p1 - 1 and the
        ' erased rows are 0..p0-1, the rows at y = 0.
        For i = 0 To ancho
            ' Same offsets as the left scan, applied down each column instead of across each row.
            Dim p0 As Integer = CInt(_conf.AnchoBandaNegraPegadaBorde * factorEscala)
            Dim p1 As Integer = CInt((_conf.AnchoBandaNegraPegadaBorde + _conf.LongitudSegmentoBlancoInterior) * factorEscala)
            Dim numPixelsBlancos As Integer = 0
            For j = p0 To p1 - 1
                If _utlPixels.EsBlanco(img.GetPixel(i, j), _conf.CoefMinLuminosidadParaBlanco) Then
                    numPixelsBlancos += 1
                End If
            Next
            Dim coefPB As Single = numPixelsBlancos / (_conf.LongitudSegmentoBlancoInterior * factorEscala)
            If coefPB >= _conf.CoefUmbralSimilitud Then
                'Es posible que tengamos lineas azules, verdes o rojas que no se han borrado
                'Las borramos
                For j = 0 To p0 - 1
                    If Not _utlPixels.EsBlanco(img.GetPixel(i, j), _conf.CoefMinLuminosidadParaBlanco) Then
                        ' IntPoint takes x first, so here the column i goes first, the reverse of
                        ' the row scans.
                        listaPuntosBorrar.Add(New AForge.IntPoint(i, j))
                    End If
                Next
            End If
        Next

        Return listaPuntosBorrar
    End Function

    Private Function ObtenerPuntos2BorrarSuperior(ByVal img As AForge.Imaging.UnmanagedImage, ByVal factorEscala As Single) As List(Of AForge.IntPoint)
        Dim listaPuntosBorrar As New List(Of AForge.IntPoint)

        Dim ancho As Integer = img.Width - 1
        For i = 0 To ancho
            ' For each column, tests rows counted back from y = Height - 1. Example: height 800,
            ' band 10, segment 40, factor 1 tests rows 750 to 789 and, when the ratio passes,
            ' erases non-white pixels in rows 790 to 799.
            Dim p0 As Integer = CInt(img.Height - (_conf.LongitudSegmentoBlancoInterior + _conf.AnchoBandaNegraPegadaBorde) * factorEscala)
            Dim p1 As Integer = CInt(img.Height - _conf.AnchoBandaNegraPegadaBorde * factorEscala)
            Dim numPixelsBlancos As Integer = 0
            For j = p0 To p1 - 1
                If _utlPixels.EsBlanco(img.GetPixel(i, j), _conf.CoefMinLuminosidadParaBlanco) Then
                    numPixelsBlancos += 1
                End If
            Next
            Dim coefPB As Single = numPixelsBlancos / (_conf.LongitudSegmentoBlancoInterior * factorEscala)
            If coefPB >= _conf.CoefUmbralSimilitud Then
                'Es posible que tengamos lineas azules, verdes o rojas que no se han borrado
                'Las borramos
                For j = p1 To img.Height - 1
                    If Not _utlPixels.EsBlanco(img.GetPixel(i, j), _conf.CoefMinLuminosidadParaBlanco) Then
                        listaPuntosBorrar.Add(New AForge.IntPoint(i, j))
                    End If
                Next
            End If
        Next

        Return listaPuntosBorrar
    End Function
#End Region

End Class
