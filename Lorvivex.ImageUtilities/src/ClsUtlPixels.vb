' Provides pixel tests and counts over GDI+ bitmaps and over IBinaryBitmap images, plus routines
' that convert whole images into Color matrices. Most counting methods reduce to one of two
' per-pixel tests. On colour bitmaps that test is EsBlanco, a brightness threshold. On binary
' images it is a comparison of Pixels(x, y) with PixelBinaryEnum.Blanco or Pintado. EsLineaBlanca
' and EsColumnaBlanca turn those tests into a whiteness ratio for one row or column.
' DevolverSiguientesLineas and DevolverSiguientesColumnas then walk rows or columns to find where
' a band of one kind ends.
Imports System.Drawing
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports AForge


Public Class ClsUtlPixels
    Implements IUtlPixels

    ''' <summary>
    ''' Visits every pixel of r column by column, from Left up to but not including Right and
    ''' Bottom. r must lie inside bmp, because GetPixel throws for coordinates outside the bitmap.
    ''' </summary>
    Public Function ContarPixelsNoBlancos(r As Rectangle, bmp As Bitmap, PctgMinLuminosidadParaBlanco As Single) As Integer Implements IUtlPixels.ContarPixelsNoBlancos
        Dim cont As Integer = 0

        For x As Integer = r.Left To r.Right - 1
            For y As Integer = r.Top To r.Bottom - 1
                If EsBlanco(x, y, bmp, PctgMinLuminosidadParaBlanco) = False Then
                    cont = cont + 1
                End If
            Next
        Next

        Return cont
    End Function

    Public Function ContarPixelsNoBlancos(puntos As List(Of IntPoint), bmp As Bitmap, PctgMinLuminosidadParaBlanco As Single) As Integer Implements IUtlPixels.ContarPixelsNoBlancos
        Dim cont As Integer = 0

        For Each item As IntPoint In puntos
            ' Points with negative coordinates are skipped, and so are points in the last column
            ' or row, since the test is X < Width - 1. With Width 100, only X values from 0 to 98
            ' are tested.
            If item.X >= 0 AndAlso item.Y >= 0 AndAlso item.X < bmp.Width - 1 AndAlso item.Y < bmp.Height - 1 Then
                If EsBlanco(item.X, item.Y, bmp, PctgMinLuminosidadParaBlanco) = False Then
                    cont = cont + 1
                End If
            End If
        Next

        Return cont
    End Function

    Public Function ContarPixelsNoBlancos(r As Rectangle, binBitmap As IBinaryBitmap) As Integer Implements IUtlPixels.ContarPixelsNoBlancos
        Dim cont As Integer = 0
        For x As Integer = r.Left To r.Right - 1
            For y As Integer = r.Top To r.Bottom - 1
                If binBitmap.Pixels(x, y) = PixelBinaryEnum.Pintado Then
                    cont = cont + 1
                End If
            Next
        Next

        Return cont
    End Function

    ''' <summary>
    ''' Only pixels equal to Blanco are counted, so the result depends on the same half-open bounds
    ''' of r as the other rectangle overloads.
    ''' </summary>
    Public Function ContarPixelsBlancos(r As Rectangle, binBitmap As IBinaryBitmap) As Integer Implements IUtlPixels.ContarPixelsBlancos
        Dim cont As Integer = 0
        For x As Integer = r.Left To r.Right - 1
            For y As Integer = r.Top To r.Bottom - 1
                If binBitmap.Pixels(x, y) = PixelBinaryEnum.Blanco Then
                    cont = cont + 1
                End If
            Next
        Next

        Return cont
    End Function


    ''' <summary>
    ''' No bounds check is made here, so every point must be a valid coordinate of binBitmap.
    ''' </summary>
    Public Function ContarPixelsBlancos(puntos As List(Of IntPoint), binBitmap As IBinaryBitmap) As Integer Implements IUtlPixels.ContarPixelsBlancos
        Dim cont As Integer = 0
        For Each p As IntPoint In puntos
            If binBitmap.Pixels(p.X, p.Y) = PixelBinaryEnum.Blanco Then
                cont = cont + 1
            End If
        Next

        Return cont
    End Function

    Public Function ContarPixelsBlancos(puntos As List(Of IntPoint), bmp As Bitmap, PctgMinLuminosidadParaBlanco As Single) As Integer Implements IUtlPixels.ContarPixelsBlancos
        Dim cont As Integer = 0

        ' Every point that the matching ContarPixelsNoBlancos overload skips is counted here as
        ' white. For the same list, bitmap and threshold, the two results therefore add up to
        ' puntos.Count.
        For Each item As IntPoint In puntos
            If item.X < 0 OrElse item.Y < 0 Then
                cont = cont + 1
            ElseIf item.X >= bmp.Width - 1 OrElse item.Y >= bmp.Height - 1 Then
                cont = cont + 1
            Else

                If EsBlanco(item.X, item.Y, bmp, PctgMinLuminosidadParaBlanco) Then
                    cont = cont + 1
                End If
            End If

        Next

        Return cont
    End Function

    ''' <summary>
    ''' GetPixel reads one pixel at a time, so the loops above that call this cost one GetPixel call
    ''' per pixel visited.
    ''' </summary>
    Public Function EsBlanco(x As Integer, y As Integer, bmp As Bitmap, pctgMinLuminosidadParaBlanco As Single) As Boolean Implements IUtlPixels.EsBlanco
        Dim c As Color = bmp.GetPixel(x, y)
        Return EsBlanco(c, pctgMinLuminosidadParaBlanco)
    End Function

    ''' <summary>
    ''' Color.GetBrightness returns the HSL lightness, (max + min) / 2 of the RGB channels, scaled
    ''' to 0–1, so the threshold is a fraction rather than a percentage. For example, RGB (200, 200,
    ''' 100) gives 150 / 255 ≈ 0.588. It counts as white with a threshold of 0.5 but not with 0.6.
    ''' </summary>
    Public Function EsBlanco(c As Color, pctgMinLuminosidadParaBlanco As Single) As Boolean Implements IUtlPixels.EsBlanco
        Dim bEsBlanco As Boolean
        If c.GetBrightness >= pctgMinLuminosidadParaBlanco Then
            bEsBlanco = True
        Else
            bEsBlanco = False
        End If

        Return bEsBlanco
    End Function

    ''' <summary>
    ''' Counts Blanco pixels along row y between r0.Left and r0.Right - 1 and compares their share
    ''' of r0.Width with pctgParaLineaBlanca.
    ''' </summary>
    Public Function EsLineaBlanca(y As Integer, r0 As Rectangle, binBitmap As IBinaryBitmap, pctgParaLineaBlanca As Single) As Boolean Implements IUtlPixels.EsLineaBlanca

        Dim contPixelsBlancos As Integer = 0

        For x As Integer = r0.Left To r0.Right - 1
            If binBitmap.Pixels(x, y) = PixelBinaryEnum.Blanco Then contPixelsBlancos += 1

        Next

        ' Integer divided by Integer with / gives a Double in VB, so this is a true ratio. For
        ' example, 40 white pixels out of a width of 50 gives 0.8, which passes a 0.75 threshold.
        ' A zero width gives NaN, the comparison is false, and the method returns False.
        If contPixelsBlancos / r0.Width >= pctgParaLineaBlanca Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function EsColumnaBlanca(x As Integer, r0 As Rectangle, binBitmap As IBinaryBitmap, pctgParaColumnaBlanca As Single) As Boolean Implements IUtlPixels.EsColumnaBlanca

        Dim contPixelsBlancos As Integer = 0

        For y As Integer = r0.Top To r0.Bottom - 1
            If binBitmap.Pixels(x, y) = PixelBinaryEnum.Blanco Then contPixelsBlancos += 1

        Next

        ' Same ratio test as EsLineaBlanca, taken down column x over r0.Height.
        If contPixelsBlancos / r0.Height >= pctgParaColumnaBlanca Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the last row of the band that starts at y, where each row's whiteness matches
    ''' bEsBlanca. Row y itself is never tested. Rows closer to y than anchoMinimoFranja are
    ''' absorbed into the band without being tested. If no differing row is found, the result is
    ''' r0.Bottom - 1, or y when y is already the last row.
    ''' </summary>
    Public Function DevolverSiguientesLineas(y As Integer, r0 As Rectangle, bEsBlanca As Boolean, binBitmap As IBinaryBitmap, pctgParaLineaBlanca As Single, anchoMinimoFranja As Integer) As Integer Implements IUtlPixels.DevolverSiguientesLineas
        Dim j As Integer = y
        For jj As Integer = j + 1 To r0.Bottom - 1
            ' Example with y = 10 and anchoMinimoFranja = 3: row 11 gives 2 < 3, so it is absorbed
            ' and j becomes 11. Row 12 gives 3, so if its whiteness differs from bEsBlanca, 11 is
            ' returned.
            If jj - y + 1 >= anchoMinimoFranja AndAlso bEsBlanca <> EsLineaBlanca(jj, r0, binBitmap, pctgParaLineaBlanca) Then Return j
            j = jj
        Next
        Return j
    End Function
    ''' <summary>
    ''' Column counterpart of DevolverSiguientesLineas, with the same absorption rule and the same
    ''' return values, bounded by r0.Right - 1.
    ''' </summary>
    Public Function DevolverSiguientesColumnas(x As Integer, r0 As Rectangle, bEsBlanca As Boolean, binBitmap As IBinaryBitmap, pctgParaColumnaBlanca As Single, anchoMinimoFranja As Integer) As Integer Implements IUtlPixels.DevolverSiguientesColumnas
        Dim j As Integer = x
        For jj As Integer = j + 1 To r0.Right - 1
            If jj - x + 1 >= anchoMinimoFranja AndAlso bEsBlanca <> EsColumnaBlanca(jj, r0, binBitmap, pctgParaColumnaBlanca) Then Return j
            j = jj
        Next
        Return j
    End Function

    ''' <summary>
    ''' Creates a raster helper through ImageUtilitiesFactory and uses the whole bitmap as the
    ''' bounds. It then delegates to the full overload. Although declared Private, it is reachable
    ''' through IUtlPixels.
    ''' </summary>
    Private Function EsPuntoNegro(p As IntPoint, binBitmap As IBinaryBitmap, radioInterior As Integer, radioExterior As Integer) As Boolean Implements IUtlPixels.EsPuntoNegro
        Dim utlRaster As IUtlRaster = ImageUtilitiesFactory.NewUtlRaster()
        Dim rectanguloBordes As New Rectangle(0, 0, binBitmap.Width, binBitmap.Height)
        Return Me.EsPuntoNegro(p, binBitmap, radioInterior, radioExterior, utlRaster, rectanguloBordes)
    End Function


    Private Function EsPuntoNegro(p As IntPoint, binBitmap As IBinaryBitmap, intRadioInterior As Integer, intRadioExterior As Integer, utlRaster As IUtlRaster, rectanguloBordes As Rectangle) As Boolean Implements IUtlPixels.EsPuntoNegro
        ' Counts the Pintado pixels among the points that RasterAnilloExcluirOutOfBounds returns
        ' for p, the two radii and rectanguloBordes. The result is True only when that count is
        ' zero, including when the sequence is empty.
        Dim puntosFiltrados = (From punto In utlRaster.RasterAnilloExcluirOutOfBounds(p.X, p.Y, intRadioInterior, intRadioExterior, rectanguloBordes)
                                                   Where binBitmap.Pixels(punto.X, punto.Y) = PixelBinaryEnum.Pintado).Count()

        If puntosFiltrados = 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Locks the bitmap read-only and decodes each pixel straight from the locked buffer. The
    ''' Finally block unlocks it even when an unsupported format throws.
    ''' </summary>
    Public Function GetColorMatrix(bmp As System.Drawing.Bitmap) As System.Drawing.Color(,) Implements IUtlPixels.GetColorMatrix

        ' GetPixelFormatSize returns bits per pixel, so the supported formats give 1, 3 or 4
        ' bytes.
        Dim BytesPerPixel As Byte = System.Drawing.Image.GetPixelFormatSize(bmp.PixelFormat) / 8
        ' The matrix is indexed (x, y), column first, matching GetPixel rather than row-major
        ' order.
        Dim MatrizColores(bmp.Size.Width - 1, bmp.Size.Height - 1) As System.Drawing.Color
        Dim bitmapData As System.Drawing.Imaging.BitmapData = bmp.LockBits(New System.Drawing.Rectangle(0, 0, bmp.Width, bmp.Height), System.Drawing.Imaging.ImageLockMode.ReadOnly, bmp.PixelFormat)

        Try
            Dim Stride As Integer = bitmapData.Stride
            Dim Pointer As IntPtr = bitmapData.Scan0

            For i As Integer = 0 To bitmapData.Height - 1

                For j As Integer = 0 To bitmapData.Width - 1

                    ' Rows are addressed through Stride, not Width * BytesPerPixel, because GDI+
                    ' pads each row to a multiple of 4 bytes. For example, a 10-pixel-wide 24bpp
                    ' row holds 30 bytes of data but has a stride of 32.
                    Dim index As Integer = Stride * i + BytesPerPixel * j

                    Dim colorPixel As System.Drawing.Color = Nothing
                    Select Case bitmapData.PixelFormat

                        ' The byte is used directly as a grey level without looking up the
                        ' palette, so the output is only correct for bitmaps with a greyscale
                        ' palette.
                        Case System.Drawing.Imaging.PixelFormat.Format8bppIndexed
                            Dim Grey = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index))
                            colorPixel = Drawing.Color.FromArgb(Grey, Grey, Grey)
                        Case System.Drawing.Imaging.PixelFormat.Format24bppRgb, System.Drawing.Imaging.PixelFormat.Format32bppRgb
                            ' GDI+ stores 24- and 32-bit pixels in memory in B, G, R(, A) order,
                            ' hence these offsets.
                            Dim Blue = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 0))
                            Dim Green = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 1))
                            Dim Red = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 2))
                            colorPixel = Drawing.Color.FromArgb(Red, Green, Blue)
                        Case System.Drawing.Imaging.PixelFormat.Format32bppArgb
                            Dim Blue = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 0))
                            Dim Green = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 1))
                            Dim Red = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 2))
                            Dim AlphaChannel = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 3))
                            ' FromArgb with three arguments creates an opaque colour, so every
                            ' entry in the matrix has alpha 255 whatever the source alpha.
                            colorPixel = Drawing.Color.FromArgb(Red, Green, Blue)
                        Case Else
                            Throw New Exception("Formato de imagen no soportado")

                    End Select

                    MatrizColores(j, i) = colorPixel
                Next j
            Next i
        Catch ex As Exception
            Throw
        Finally
            bmp.UnlockBits(bitmapData)
        End Try

        Return MatrizColores
    End Function
    ''' <summary>
    ''' Applies the same per-format decoding to an AForge UnmanagedImage. Its buffer is already
    ''' unmanaged memory, so the image is read through ImageData and Stride with no lock or unlock
    ''' step.
    ''' </summary>
    Public Function GetColorMatrix(img As AForge.Imaging.UnmanagedImage) As Drawing.Color(,) Implements IUtlPixels.GetColorMatrix
        Dim BytesPerPixel As Byte = System.Drawing.Image.GetPixelFormatSize(img.PixelFormat) / 8
        Dim MatrizColores(img.Width - 1, img.Height - 1) As System.Drawing.Color

        Dim Stride As Integer = img.Stride
        Dim Pointer As IntPtr = img.ImageData

        For i As Integer = 0 To img.Height - 1

            For j As Integer = 0 To img.Width - 1

                Dim index As Integer = Stride * i + BytesPerPixel * j

                Dim colorPixel As System.Drawing.Color = Nothing
                Select Case img.PixelFormat

                    Case System.Drawing.Imaging.PixelFormat.Format8bppIndexed
                        Dim Grey = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index))
                        colorPixel = Drawing.Color.FromArgb(Grey, Grey, Grey)
                    Case System.Drawing.Imaging.PixelFormat.Format24bppRgb, System.Drawing.Imaging.PixelFormat.Format32bppRgb
                        Dim Blue = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 0))
                        Dim Green = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 1))
                        Dim Red = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 2))
                        colorPixel = Drawing.Color.FromArgb(Red, Green, Blue)
                    Case System.Drawing.Imaging.PixelFormat.Format32bppArgb
                        Dim Blue = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 0))
                        Dim Green = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 1))
                        Dim Red = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 2))
                        Dim AlphaChannel = (System.Runtime.InteropServices.Marshal.ReadByte(Pointer, index + 3))
                        colorPixel = Drawing.Color.FromArgb(Red, Green, Blue)
                    Case Else
                        Throw New Exception("Formato de imagen no soportado")

                End Select

                MatrizColores(j, i) = colorPixel
            Next j
        Next i

        Return MatrizColores
    End Function

End Class
