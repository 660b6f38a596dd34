' Produces a new bitmap in a pixel format the library accepts. 24-bit RGB and 8-bit indexed images
' are cloned as they are, and any other format is redrawn onto a new 24-bit RGB bitmap.
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public Class ClsUtlBitmap
    Implements IUtlBitmap

    Public Function ClonarConvertirPixelFormat(bmp As Bitmap) As Bitmap Implements IUtlBitmap.ClonarConvertirPixelFormat
        Dim bmpNew As Bitmap = Nothing
        Select Case bmp.PixelFormat
            Case Imaging.PixelFormat.Format24bppRgb,
                Imaging.PixelFormat.Format8bppIndexed

                bmpNew = bmp.Clone
            Case Else
                bmpNew = New Bitmap(bmp.Width, bmp.Height, Imaging.PixelFormat.Format24bppRgb)
                Using g As Graphics = Graphics.FromImage(bmpNew)
                    g.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
                End Using
                ' Copies the source DPI, because a newly created Bitmap would otherwise carry the
                ' default resolution.
                bmpNew.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)

        End Select
        Return bmpNew
    End Function
End Class
