' Turns an image into a fixed-length vector of per-pixel hues for comparison with the cluster
' patterns. The image is resized to the reference size from settings and its raw bytes are read.
' Each pixel's hue in degrees is then stored at row-major position y*width+x, with 0 left wherever
' a pixel is too grey, too dark or too bright.
Imports System.Drawing.Drawing2D
Imports System.Drawing

Friend Class ImagesHelper
    Public Function CalculateNormalizedHues(IDImage As Integer) As Integer()
        Dim srcData As Byte()
        Dim posX, posY As Integer
        Dim alto, ancho As Integer
        Dim imageResized As Integer
        Dim SaturationThreshold, BrightnessMinThreshold, BrightnessMaxThreshold As Single
        Dim incluirPixel As Boolean
        Dim hue, PixelPosition As Integer
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        Dim c As Color
        Dim hues() As Integer
        Try
            ' Resizing to the reference size gives every image the same vector length, whatever
            ' its original size.
            imageResized = oGdPictureImaging.GetResizedGdPictureImage(IDImage, My.Settings.ReferenceWidth, My.Settings.ReferenceHeight, InterpolationMode.High)
            alto = oGdPictureImaging.GetHeight(imageResized)
            ancho = oGdPictureImaging.GetWidth(imageResized)
            ' The buffer holds four bytes per pixel. ReDim takes an upper bound, so it has one
            ' byte more than width*height*4.
            ReDim srcData(ancho * alto * 4)
            oGdPictureImaging.GetPixelArrayByte(imageResized, srcData, 0, 0, ancho, alto)

        Catch ex As Exception
            Throw ex
        End Try

        SaturationThreshold = My.Settings.UmbralMinimoSaturacion
        BrightnessMinThreshold = My.Settings.UmbralMinimoLuminosidad
        BrightnessMaxThreshold = My.Settings.UmbralMaximoLuminosidad

        ' The upper bound gives width*height+1 elements; the last one is never written, so it
        ' stays 0.
        ReDim hues(ancho * alto)
        InitializeArrayToCeros(hues)

        Try
            For posX = 0 To ancho - 1
                For posY = 0 To alto - 1

                    r = srcData(posY * 4 * ancho + posX * 4)
                    g = srcData(posY * 4 * ancho + posX * 4 + 1)
                    b = srcData(posY * 4 * ancho + posX * 4 + 2)
                    ' The three-argument FromArgb takes red, green and blue in that order, so red
                    ' comes from byte offset 2 and blue from offset 0 of each pixel.
                    c = Color.FromArgb(b, g, r)

                    PixelPosition = posY * ancho + posX
                    ' CInt rounds, so 359.6 becomes 360, which Mod 360 folds to 0.
                    hue = CInt(c.GetHue()) Mod 360


                    Dim Saturation As Single = c.GetSaturation()
                    Dim Brightness As Single = c.GetBrightness()
                    incluirPixel = True

                    ' Excluded pixels keep 0, so in the vector they cannot be told apart from
                    ' pixels whose hue is 0.
                    If Saturation <= SaturationThreshold Then
                        incluirPixel = False
                    ElseIf Brightness <= BrightnessMinThreshold Then
                        incluirPixel = False
                    ElseIf Brightness >= BrightnessMaxThreshold Then
                        incluirPixel = False
                    End If

                    If incluirPixel Then
                        If hues(PixelPosition) = 0 Then
                            hues(PixelPosition) = hue
                        Else
                            System.Diagnostics.Debugger.Break()
                            hues(PixelPosition) = (hues(PixelPosition) + hue) / 2
                        End If
                    End If


                Next
            Next
        Catch ex As Exception
            Throw ex
        Finally
            ' Releases the resized copy whether the loop finishes or throws.
            oGdPictureImaging.ReleaseGdPictureImage(imageResized)
        End Try

        Return hues
    End Function

    Public Shared Sub InitializeArrayToCeros(ByVal hues() As Integer)

        For f As Integer = LBound(hues) To UBound(hues)
            hues(f) = 0
        Next

    End Sub
End Class
