' Tests whether parts of an AForge UnmanagedImage are dark or light: single pixels by RGB colour,
' and rectangle outlines and line segments by reading one byte per pixel straight from the buffer,
' where a byte under 128 counts as black and 128 or more as white. Rectangle and segment checks
' return False when any corner or endpoint lies outside the image, and on the first pixel of the
' wrong shade. Filled circles are built by rasterising a circumference and filling each row
' between its extreme points.
Imports System.Drawing
Imports AForge
Imports AForge.Imaging

Namespace DigiIdentidad.OMR.Acuses
Public Class ShapesHelper

  ''' <summary>
  ''' Only an exact zero in all three channels counts; alpha is not looked at.
  ''' </summary>
  Public Function EsNegro(c As System.Drawing.Color) As Boolean
    If c.R = 0 AndAlso c.G = 0 AndAlso c.B = 0 Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Compares R, G and B only, ignoring alpha; coordinates outside the image return
  ''' resultIfOutOfBounds without reading any pixel.
  ''' </summary>
  Public Function CheckPixelColorWithBoundsCheck(preparedImage As UnmanagedImage, x As Integer, y As Integer, c As System.Drawing.Color, resultIfOutOfBounds As Boolean) As Boolean
    If x < 0 OrElse y < 0 OrElse x >= preparedImage.Width OrElse y >= preparedImage.Height Then
      Return resultIfOutOfBounds
    Else
      Dim colResult As System.Drawing.Color = preparedImage.GetPixel(x, y)
      Return c.R = colResult.R AndAlso
             c.G = colResult.G AndAlso
             c.B = colResult.B
    End If
  End Function


  Public Function EsPixelNegroWithBoundsCheck(preparedImage As UnmanagedImage, x As Integer, y As Integer, resultIfOutOfBounds As Boolean) As Boolean
    Return CheckPixelColorWithBoundsCheck(preparedImage, x, y, Color.Black, resultIfOutOfBounds)
  End Function


  ''' <summary>
  ''' Checks only the outline, the rows y0 and y1 and the columns x0 and x1, never the interior;
  ''' every border byte must be under 128. Corners are inclusive and should satisfy x0 &lt;= x1 and
  ''' y0 &lt;= y1, since with both reversed the loops run zero times and the result is True.
  ''' </summary>
  Public Function CheckRectanguloNegro(preparedImage As UnmanagedImage, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Boolean

    If x0 < 0 OrElse x1 < 0 OrElse y0 < 0 OrElse y1 < 0 Then
      Return False
    End If

    Dim imageWidth As Integer = preparedImage.Width

    If x0 >= imageWidth OrElse x1 >= imageWidth Then
      Return False
    End If

    Dim imageHeight As Integer = preparedImage.Height

    If y0 >= imageHeight OrElse y1 >= imageHeight Then
      Return False
    End If

    Dim stride As Integer = preparedImage.Stride
    ' Row start is ImageData plus y times stride; the column is then used as a byte offset, so one
    ' byte per pixel is assumed.
    Dim unmanagedImagePtr0 As IntPtr = preparedImage.ImageData + y0 * stride
    Dim unmanagedImagePtr1 As IntPtr = preparedImage.ImageData + y1 * stride

    Dim x As Integer

    For x = x0 To x1
      If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x) >= 128 Then Return False
      If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr1, x) >= 128 Then Return False
    Next

    Dim y As Integer
    unmanagedImagePtr0 = preparedImage.ImageData + y0 * stride

    ' Walks down one stride per row, testing the left and right columns.
    For y = y0 To y1
      If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x0) >= 128 Then Return False
      If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x1) >= 128 Then Return False
      unmanagedImagePtr0 += stride
    Next

    Return True
  End Function


  ''' <summary>
  ''' Inclusive far corner: x0 = 10 with width 5 gives x1 = 14, covering columns 10 to 14.
  ''' </summary>
  Public Function CheckRectanguloNegro(preparedImage As UnmanagedImage, x0 As Integer, y0 As Integer, tamano As Size) As Boolean
    Dim x1 As Integer = x0 + tamano.Width - 1
    Dim y1 = y0 + tamano.Height - 1
    Return CheckRectanguloNegro(preparedImage, x0, y0, x1, y1)
  End Function


  ''' <summary>
  ''' Rectangle.Right is exclusive, so width minus one gives the last pixel column, and height minus
  ''' one the last row.
  ''' </summary>
  Public Function CheckRectanguloNegro(preparedImage As UnmanagedImage, r As System.Drawing.Rectangle) As Boolean
    Dim x0 As Integer = r.Left
    Dim y0 As Integer = r.Top
    Dim x1 As Integer = x0 + r.Width - 1
    Dim y1 As Integer = y0 + r.Height - 1
    Return CheckRectanguloNegro(preparedImage, x0, y0, x1, y1)
  End Function


  ''' <summary>
  ''' Same outline walk as the black check, but every border byte must be 128 or more.
  ''' </summary>
  Public Function CheckRectanguloBlanco(preparedImage As UnmanagedImage, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Boolean

    If x0 < 0 OrElse x1 < 0 OrElse y0 < 0 OrElse y1 < 0 Then
      Return False
    End If

    Dim imageWidth As Integer = preparedImage.Width

    If x0 >= imageWidth OrElse x1 >= imageWidth Then
      Return False
    End If

    Dim imageHeight As Integer = preparedImage.Height

    If y0 >= imageHeight OrElse y1 >= imageHeight Then
      Return False
    End If

    Dim stride As Integer = preparedImage.Stride
    Dim unmanagedImagePtr0 As IntPtr = preparedImage.ImageData + y0 * stride
    Dim unmanagedImagePtr1 As IntPtr = preparedImage.ImageData + y1 * stride

    Dim x As Integer
    For x = x0 To x1
      If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x) < 128 Then Return False
      If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr1, x) < 128 Then Return False
    Next

    Dim y As Integer

    unmanagedImagePtr0 = preparedImage.ImageData + y0 * stride

    For y = y0 To y1
      If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x0) < 128 Then Return False
      If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x1) < 128 Then Return False
      unmanagedImagePtr0 += stride
    Next

    Return True
  End Function


  Public Function CheckRectanguloBlanco(preparedImage As UnmanagedImage, x0 As Integer, y0 As Integer, tamano As Size) As Boolean
    Dim x1 As Integer = x0 + tamano.Width - 1
    Dim y1 = y0 + tamano.Height - 1
    Return CheckRectanguloBlanco(preparedImage, x0, y0, x1, y1)
  End Function


  Public Function CheckRectanguloBlanco(preparedImage As UnmanagedImage, r As System.Drawing.Rectangle) As Boolean
    Dim x0 As Integer = r.Left
    Dim y0 As Integer = r.Top
    Dim x1 As Integer = x0 + r.Width - 1
    Dim y1 As Integer = y0 + r.Height - 1
    Return CheckRectanguloBlanco(preparedImage, x0, y0, x1, y1)
  End Function


  ''' <summary>
  ''' Vertical and horizontal segments are scanned directly from the first to the second coordinate,
  ''' so they need y0 &lt;= y1 or x0 &lt;= x1 respectively, or the loop runs zero times and returns
  ''' True; any other segment is tested on the points from RasterLine. Every pixel must be under
  ''' 128.
  ''' </summary>
  Public Function CheckSegmentoNegro(preparedImage As UnmanagedImage, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Boolean

    If x0 < 0 OrElse x1 < 0 OrElse y0 < 0 OrElse y1 < 0 Then
      Return False
    End If

    Dim imageWidth As Integer = preparedImage.Width

    If x0 >= imageWidth OrElse x1 >= imageWidth Then
      Return False
    End If

    Dim imageHeight As Integer = preparedImage.Height

    If y0 >= imageHeight OrElse y1 >= imageHeight Then
      Return False
    End If

    Dim stride As Integer = preparedImage.Stride

    If x0 = x1 Then

      Dim unmanagedImagePtr0 As IntPtr = preparedImage.ImageData + y0 * stride

      Dim y As Integer
      For y = y0 To y1
        If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x0) >= 128 Then Return False
        unmanagedImagePtr0 += stride
      Next

      Return True

    ElseIf y0 = y1 Then

      Dim unmanagedImagePtr0 As IntPtr = preparedImage.ImageData + y0 * stride

      Dim x As Integer
      For x = x0 To x1
        If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x) >= 128 Then Return False
      Next

      Return True
    Else

      Dim utlRaster As New UtlRaster()

      ' Each point is read at ImageData + Y * stride + X; All stops at the first byte of 128 or
      ' more.
      If (Not (utlRaster.RasterLine(New IntPoint(x0, y0), New IntPoint(x1, y1)).All(Function(p) Runtime.InteropServices.Marshal.ReadByte(preparedImage.ImageData + p.Y * stride + p.X, 0) < 128))) Then
        Return False
      End If

      Return True
   End If

  End Function

  ''' <summary>
  ''' Mirror of CheckSegmentoNegro: every pixel on the segment must be 128 or more.
  ''' </summary>
  Public Function CheckSegmentoBlanco(preparedImage As UnmanagedImage, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Boolean

    If x0 < 0 OrElse x1 < 0 OrElse y0 < 0 OrElse y1 < 0 Then
      Return False
    End If

    Dim imageWidth As Integer = preparedImage.Width

    If x0 >= imageWidth OrElse x1 >= imageWidth Then
      Return False
    End If

    Dim imageHeight As Integer = preparedImage.Height

    If y0 >= imageHeight OrElse y1 >= imageHeight Then
      Return False
    End If

    Dim stride As Integer = preparedImage.Stride

    If x0 = x1 Then

      Dim unmanagedImagePtr0 As IntPtr = preparedImage.ImageData + y0 * stride

      Dim y As Integer
      For y = y0 To y1
        If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x0) < 128 Then Return False
        unmanagedImagePtr0 += stride
      Next

      Return True

    ElseIf y0 = y1 Then

      Dim unmanagedImagePtr0 As IntPtr = preparedImage.ImageData + y0 * stride

      Dim x As Integer
      For x = x0 To x1
        If Runtime.InteropServices.Marshal.ReadByte(unmanagedImagePtr0, x) < 128 Then Return False
      Next

      Return True
    Else

      Dim utlRaster As New UtlRaster()

      If (Not (utlRaster.RasterLine(New IntPoint(x0, y0), New IntPoint(x1, y1)).All(Function(p) Runtime.InteropServices.Marshal.ReadByte(preparedImage.ImageData + p.Y * stride + p.X, 0) >= 128))) Then
        Return False
      End If

      Return True
    End If

  End Function


  ''' <summary>
  ''' Integer midpoint circle walk starting at (-r, 0) and stepping until x reaches 0, adding the
  ''' four symmetric points of each step, so points can repeat. For r = 1 it adds (x0+1, y0), (x0,
  ''' y0+1), (x0-1, y0), (x0, y0-1), then y becomes 1 and x becomes 0, ending the loop.
  ''' </summary>
  Private Function RasterCircurferencia(x0 As Integer, y0 As Integer, r As Integer) As List(Of IntPoint)
    Dim circle = New List(Of IntPoint)()
    Dim x = -r, y = 0, err = 2 - 2 * r ' II. Quadrant

    Do
      circle.Add(New IntPoint(x0 - x, y0 + y))
      circle.Add(New IntPoint(x0 - y, y0 - x))
      circle.Add(New IntPoint(x0 + x, y0 - y))
      circle.Add(New IntPoint(x0 + y, y0 + x))

      ' r is reused to hold the error before this step's updates; the radius is not needed once
      ' the start values are set.
      r = err

      If r <= y Then
        y += 1
        err += y * 2 + 1
      End If

      If r > x OrElse err > y Then
        x += 1
        err += x * 2 + 1
      End If
    Loop While x < 0

    Return circle
  End Function


  ''' <summary>
  ''' Fills the disc: circumference points are grouped by row and each row is filled from its
  ''' smallest to its largest X, rows in ascending Y. For radius 1 this gives one point above, three
  ''' across the centre row and one below, 5 in all.
  ''' </summary>
  Public Function RasterCirculo(x0 As Integer, y0 As Integer, radius As Integer) As List(Of IntPoint)
    Dim circle = New List(Of IntPoint)()
    Dim allP = Me.RasterCircurferencia(x0, y0, radius)

    Dim allRows = allP.GroupBy(Function(p) p.Y, Function(p) p, Function(y, a) New With {.y = y, .Group = a})

    For Each row In allRows.Select(Function(a) New With {a.y, .minX = a.Group.Min(Function(f) f.X), .maxX = a.Group.Max(Function(f) f.X)}).OrderBy(Function(af) af.y)
      For x = row.minX To row.maxX
        circle.Add(New IntPoint(x, row.y))
      Next
    Next

    Return circle
  End Function

End Class
End Namespace
