' Extracts a region of a scanned image that is described by a layout item and straightens it.
' RecortarEnderezar crops the item's container rectangle, moves the item's corners into that
' crop's coordinates and passes both to RecortarEnderezarCropped. With a zero angle that method
' crops directly; otherwise it rotates the crop and finds the corners on the rotated image through
' RecalcularEsquinasRotadas. CalcularAnguloRotarClockwise derives an angle from four corners.
' Bitmaps that are neither 8bpp indexed nor 24bpp RGB are first converted into a temporary copy,
' which is disposed afterwards, and the caller's bitmap is never disposed.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Operaciones
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports AForge.Imaging
Imports AForge.Math
Imports AForge.Math.Geometry

Public Class ClsExtraerEnderezar
    Implements IExtraerEnderezar

#Region "Propiedades"

    ''' <summary>
    ''' Supplies ToleranciaPixelsEsquinas and NumMaxIteracionesForzarRectangulo, so it must be
    ''' non-null before a non-zero angle is straightened or an angle is calculated.
    ''' </summary>
    Private _conf As Recortar = Nothing

    Private _utlGeometria As IUtlGeometria = New UtlGeometria
    Private _utlBitmap As IUtlBitmap = ImageUtilitiesFactory.NewUtlBitmap

    Public Property Configuracion As Recortar Implements Interfaces.Operaciones.IExtraerEnderezar.Configuracion
        Get
            Return Me._conf
        End Get

        Set(ByVal value As Recortar)
            _conf = value
        End Set
    End Property
#End Region

#Region "Constructor"
    Public Sub New(confRecortar As Recortar)
        _conf = confRecortar
    End Sub

#End Region

#Region "Metodos Recortar"
    Public Function RecortarEnderezar(ByVal bmpEntrada As Bitmap, ByVal itemLayout As ILayoutItem) As Bitmap Implements IExtraerEnderezar.RecortarEnderezar

        Dim bmpFinal As Bitmap = Nothing
        Dim bmpTemp As Bitmap = Nothing
        'Garantizar pixelformat 24bppRgb
        '---------------------------------

        Select Case bmpEntrada.PixelFormat
            ' These two formats are used as they are; any other format is converted into a new
            ' bitmap that this method owns and disposes at the end.
            Case Imaging.PixelFormat.Format8bppIndexed, Imaging.PixelFormat.Format24bppRgb
                bmpTemp = bmpEntrada
            Case Else
                bmpTemp = _utlBitmap.ClonarConvertirPixelFormat(bmpEntrada)

        End Select
        '-----------------------------------

        Using bmpCropped As Bitmap = Me.Crop(bmpTemp, itemLayout.RectanguloContenedor)
            ' The corners are in full-image coordinates, so shifting them by minus the container's
            ' top-left makes them relative to the crop, e.g. corner (120,80) with container at
            ' (100,50) becomes (20,30).
            bmpFinal = Me.RecortarEnderezarCropped(bmpCropped, itemLayout.AnguloRotarClockWise, itemLayout.Esquinas.Shift(-itemLayout.RectanguloContenedor.Left, -itemLayout.RectanguloContenedor.Top))
        End Using


        ' Only the converted copy is disposed; the returned bitmap is always a new one, so the
        ' caller keeps ownership of bmpEntrada.
        If bmpTemp IsNot bmpEntrada Then bmpTemp.Dispose()

        ' Handlers receive the very bitmap that is returned, so they must not dispose it.
        RaiseEvent RecortarEnderezar_ExtractedBitmap(Me, bmpFinal)
        Return bmpFinal

    End Function

    ''' <summary>
    ''' The filter returns a new bitmap and leaves the input untouched and owned by the caller.
    ''' </summary>
    Public Function Crop(ByVal bmpInicial As Bitmap, ByVal rectangulo As Rectangle) As Bitmap Implements IExtraerEnderezar.Crop
        Dim cropFilter As New Filters.Crop(rectangulo)
        Return cropFilter.Apply(bmpInicial)

    End Function


    Public Function RecortarEnderezarCropped(ByVal bmpCropped As System.Drawing.Bitmap, ByVal anguloRotarClockWise As Single, ByVal esquinas As IEsquinas) As System.Drawing.Bitmap Implements IExtraerEnderezar.RecortarEnderezarCropped

        Dim bmpFinal As Bitmap = Nothing
        Dim bmpTemp As Bitmap = Nothing
        'Garantizar pixelformat 24bppRgb
        '---------------------------------

        Select Case bmpCropped.PixelFormat
            Case Imaging.PixelFormat.Format8bppIndexed, Imaging.PixelFormat.Format24bppRgb
                bmpTemp = bmpCropped
            Case Else
                bmpTemp = _utlBitmap.ClonarConvertirPixelFormat(bmpCropped)

        End Select
        '-----------------------------------
        If anguloRotarClockWise = 0 Then

            Dim bordes As IBordes = ImageUtilitiesFactory.NewBordes(esquinas)
            ' Without rotation the result starts at Esquina11, with the top edge length as width
            ' and the left edge length as height, both converted to integers.
            Dim rect As New Rectangle(esquinas.Esquina11.X, esquinas.Esquina11.Y, CType(bordes.BordeSuperior.Length, Integer), CType(bordes.BordeIzquierdo.Length, Integer))
            Dim cropFilter As New Filters.Crop(rect)
            bmpFinal = cropFilter.Apply(bmpTemp)
        Else

            Dim backColor As System.Drawing.Color = Drawing.Color.White

            'rotar...
            RaiseEvent RecortarEnderezar_RectanguloContenedor(Me, bmpTemp, esquinas)

            'rotar bilinear (mas lento, pero ofrece mejor calidad)
            Dim rfB As New Filters.RotateBilinear(-anguloRotarClockWise, False)
            ' With keepSize False the output grows to hold the whole rotated image, and the
            ' uncovered areas are painted white.
            rfB.FillColor = backColor

            Using bmpRotado As Bitmap = rfB.Apply(bmpTemp)

                ' Rotated corners may fall slightly outside the image, so they are accepted up to
                ' the tolerance beyond each side; with tolerance 3 on a 200x100 image, X may range
                ' from -3 to 202 and Y from -3 to 102.
                Dim rectangleRotado As New Rectangle(0 - _conf.ToleranciaPixelsEsquinas, 0 - _conf.ToleranciaPixelsEsquinas, bmpRotado.Width + (2 * _conf.ToleranciaPixelsEsquinas), bmpRotado.Height + (2 * _conf.ToleranciaPixelsEsquinas))

                Dim esquinasRotadas As IEsquinas = Me.RecalcularEsquinasRotadas(bmpTemp.Size, esquinas, anguloRotarClockWise, bmpRotado.Size)
                ' The rotated bitmap is disposed when the Using block ends, so handlers must copy
                ' it if they need to keep it.
                RaiseEvent RecortarEnderezar_RotatedBitmap(Me, bmpRotado, esquinasRotadas)

                ' If any corner falls outside the tolerance rectangle, the rotation is not trusted
                ' and an unrotated copy of the input is returned instead.
                If (esquinasRotadas.ToList.Any(Function(e As AForge.IntPoint)
                                                   Dim pt As System.Drawing.Point = New System.Drawing.Point(e.X, e.Y)
                                                   Return Not rectangleRotado.Contains(pt)
                                               End Function)) Then
                    'muestra deformada!
                    bmpFinal = CType(bmpTemp.Clone(), Bitmap)
                Else
                    'muestra enderezada!
                    Dim bordesR As New Bordes(esquinasRotadas)
                    ' Width and height are capped at the rotated image size, and the rectangle is
                    ' then fitted to the image bounds, since Esquina11 may lie slightly outside
                    ' within the tolerance.
                    Dim rect As New Rectangle(esquinasRotadas.Esquina11.X, esquinasRotadas.Esquina11.Y, CType(Math.Min(bordesR.BordeSuperior.Length, CType(bmpRotado.Width, Single)), Integer), CType(Math.Min(bordesR.BordeIzquierdo.Length, CType(bmpRotado.Height, Single)), Integer))
                    Dim cropFilter As New Filters.Crop(rect.AdjustToSize(New Rectangle(0, 0, bmpRotado.Width, bmpRotado.Height)))
                    bmpFinal = cropFilter.Apply(bmpRotado)
                End If
            End Using
        End If

        If bmpTemp IsNot bmpCropped Then bmpTemp.Dispose()

        Return bmpFinal
    End Function

    ''' <summary>
    ''' Returns the bounding size of the image after rotation by angle degrees; e.g. 100x50 at 90
    ''' gives 50x100.
    ''' </summary>
    Public Function CalculateNewImageSize(ByVal originalSize As System.Drawing.Size, ByVal angle As Double) As System.Drawing.Size Implements IExtraerEnderezar.CalculateNewImageSize

        Dim angleRad As Double = -angle * Math.PI / 180
        Dim angleCos As Double = Math.Cos(angleRad)
        Dim angleSin As Double = Math.Sin(angleRad)

        Dim halfWidth As Double = originalSize.Width / 2
        Dim halfHeight As Double = originalSize.Height / 2

        Dim cx1 As Double = halfWidth * angleCos
        Dim cy1 As Double = halfWidth * angleSin
        Dim cx2 As Double = halfWidth * angleCos - halfHeight * angleSin
        Dim cy2 As Double = halfWidth * angleSin + halfHeight * angleCos
        Dim cx3 As Double = -halfHeight * angleSin
        Dim cy3 As Double = halfHeight * angleCos
        Dim cx4 As Double = 0
        Dim cy4 As Double = 0

        ' The centre and three corners of one image quarter, once rotated, span half the bounding
        ' box; for 100x50 at 90 this gives 25 by 50, and doubling plus 0.5 gives 50.5 and 100.5,
        ' which CInt rounds to even: 50 and 100.
        halfWidth = Math.Max(Math.Max(cx1, cx2), Math.Max(cx3, cx4)) - Math.Min(Math.Min(cx1, cx2), Math.Min(cx3, cx4))
        halfHeight = Math.Max(Math.Max(cy1, cy2), Math.Max(cy3, cy4)) - Math.Min(Math.Min(cy1, cy2), Math.Min(cy3, cy4))

        Return New System.Drawing.Size(CInt(halfWidth * 2 + 0.5), CInt(halfHeight * 2 + 0.5))

    End Function

    Public Function CalcularAnguloRotarClockwise(ByVal esquinas As IEsquinas) As Single Implements IExtraerEnderezar.CalcularAnguloRotarClockwise

        Dim resultado As Single = 0

        ' The corners are first forced into a rectangle so that both edges measure one consistent
        ' tilt.
        Dim esquinasRectangulo As IEsquinas = _utlGeometria.ForzarToRectanguloMayor(esquinas, Me._conf.NumMaxIteracionesForzarRectangulo)
        Dim bordesRectangulo As IBordes = ImageUtilitiesFactory.NewBordes(esquinasRectangulo)

        'Tomamos el lado mas largo para calcular el angulo a rotar
        '-----------------------------------------------------

        If bordesRectangulo.BordeSuperior.Length > bordesRectangulo.BordeIzquierdo.Length Then
            Dim l1 As Line = CType(bordesRectangulo.BordeSuperior, Line)
            Dim p11 As AForge.IntPoint = esquinasRectangulo.Esquina21, p12 As AForge.IntPoint = esquinasRectangulo.Esquina22
            ' A horizontal reference runs from Esquina21 at its own height to Esquina22's X;
            ' GetAngleBetweenLines gives the acute angle between the two lines in degrees.
            Dim l2 As Line = Line.FromPoints(CType(p11, AForge.Point), CType(New AForge.IntPoint(p12.X, p11.Y), AForge.Point))
            resultado = l1.GetAngleBetweenLines(l2)
            ' The acute angle carries no sign, so it is negated when Esquina22 lies lower than
            ' Esquina21, and forced to exactly zero when both share a Y.
            If p11.Y < p12.Y Then
                resultado = -resultado
            ElseIf p11.Y = p12.Y Then
                resultado = 0
            End If

        Else
            Dim l1 As Line = CType(bordesRectangulo.BordeIzquierdo, Line)
            Dim p11 As AForge.IntPoint = esquinasRectangulo.Esquina11, p12 As AForge.IntPoint = esquinasRectangulo.Esquina21
            ' For the left edge the reference is vertical, from Esquina11 down to Esquina21's Y.
            Dim l2 As Line = Line.FromPoints(CType(p11, AForge.Point), CType(New AForge.IntPoint(p11.X, p12.Y), AForge.Point))
            resultado = l1.GetAngleBetweenLines(l2)
            ' Here the sign is inverted relative to the horizontal case: the angle stays positive
            ' when Esquina21 is to the right of Esquina11.
            If p11.X < p12.X Then
            ElseIf p11.X = p12.X Then
                resultado = 0
            Else
                resultado = -resultado
            End If
        End If

        Return resultado

    End Function

    Private Function CalcularAnguloRotarCounterClockwise(ByVal esquinas As Esquinas) As Single

        ' Same magnitude with the opposite direction.
        Return -1 * Me.CalcularAnguloRotarClockwise(esquinas)

    End Function


    ''' <summary>
    ''' Maps corners of an image of originalSize, rotated clockwise about its centre, into a
    ''' container of newSize; e.g. 100x50 at 90 into 50x100 moves corner (0,0) to (50,0).
    ''' </summary>
    Public Function RecalcularEsquinasRotadas(ByVal originalSize As System.Drawing.Size, ByVal esquinas As IEsquinas, ByVal anguloClockWise As Single, ByVal newSize As System.Drawing.Size) As IEsquinas Implements IExtraerEnderezar.RecalcularEsquinasRotadas

        Dim nuevasEsquinas As IEsquinas = New Esquinas

        '1) Determinar punto central de la imagen original y de la imagen (contenedora) rotada
        Dim centerPoint As System.Drawing.Point = New System.Drawing.Point(CType(originalSize.Width / 2, Integer), CType(originalSize.Height / 2, Integer))
        ' Both centres are converted to integers by rounding to even, so odd sizes can be off by
        ' one pixel.
        Dim centerPointRotado As System.Drawing.Point = New System.Drawing.Point(CType(newSize.Width / 2, Integer), CType(newSize.Height / 2, Integer))

        '2) Determinar el shift entre el original y el contenedor
        Dim shift As New System.Drawing.Point(centerPointRotado.X - centerPoint.X, centerPointRotado.Y - centerPoint.Y)

        '3) rotar
        Dim rotMat As New System.Drawing.Drawing2D.Matrix
        ' GDI+ turns positive angles clockwise in y-down image coordinates, while the bitmap
        ' filter above receives the negated value of the same angle.
        rotMat.RotateAt(anguloClockWise, centerPoint)

        Dim ptsArray() As System.Drawing.Point = esquinas.ToPointArray
        ' Transforming integer points rounds each result; in the example, (0,0) about (50,25)
        ' becomes (75,-25).
        rotMat.TransformPoints(ptsArray)
        rotMat.Dispose()

        '4) desplazar por shift
        For i As Integer = ptsArray.GetLowerBound(0) To ptsArray.GetUpperBound(0)
            ' Adding the shift between centres moves the points into the enlarged container:
            ' (75,-25) plus (-25,25) gives (50,0).
            ptsArray(i).X += shift.X
            ptsArray(i).Y += shift.Y
        Next

        nuevasEsquinas.FromPointArray(ptsArray)

        Return nuevasEsquinas

    End Function
#End Region

#Region "Events"

    ''' <summary>
    ''' During one call the events fire in declaration order, and RectanguloContenedor and
    ''' RotatedBitmap fire only when the angle is non-zero.
    ''' </summary>
    Public Event RecortarEnderezar_RectanguloContenedor(sender As IExtraerEnderezar, bmp As System.Drawing.Bitmap, esquinas As IEsquinas) Implements IExtraerEnderezar.RecortarEnderezar_RectanguloContenedor
    Public Event RecortarEnderezar_RotatedBitmap(sender As IExtraerEnderezar, bmp As System.Drawing.Bitmap, esquinas As IEsquinas) Implements IExtraerEnderezar.RecortarEnderezar_RotatedBitmap
    Public Event RecortarEnderezar_ExtractedBitmap(sender As IExtraerEnderezar, bmp As System.Drawing.Bitmap) Implements IExtraerEnderezar.RecortarEnderezar_ExtractedBitmap
#End Region


End Class
