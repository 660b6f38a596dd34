' Declares crop-and-straighten of a region of a bitmap. Helper signatures expose the pieces
' separately: a clockwise angle computed from the corners, the image size after a rotation, and
' the corners remapped after rotating. Three events hand out the intermediate bitmaps at the
' bounding-rectangle, rotated and extracted stages.
Imports System.Drawing
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Configuracion

Namespace Operaciones

    Public Interface IExtraerEnderezar
        Event RecortarEnderezar_RectanguloContenedor(ByVal sender As IExtraerEnderezar, ByVal croppedBitmap As Bitmap, ByVal esquinas As IEsquinas)
        Event RecortarEnderezar_RotatedBitmap(ByVal sender As IExtraerEnderezar, ByVal rotatedBitmap As Bitmap, ByVal rotatedEsquinas As IEsquinas)
        Event RecortarEnderezar_ExtractedBitmap(ByVal sender As IExtraerEnderezar, ByVal extractedBitmap As Bitmap)

        Function RecortarEnderezar(ByVal bmpInicial As Bitmap, ByVal itemLayout As ILayoutItem) As Bitmap
        Function Crop(ByVal bmpInicial As Bitmap, ByVal rectangulo As Rectangle) As Bitmap

        Function RecortarEnderezarCropped(ByVal bmpCropped As Bitmap, ByVal anguloRotarClockWise As Single, ByVal esquinas As IEsquinas) As Bitmap

        Function CalcularAnguloRotarClockwise(ByVal esquinas As IEsquinas) As Single
        ''' <summary>
        ''' Takes the angle as Double while the other members use Single, so a value from
        ''' CalcularAnguloRotarClockwise widens to Double implicitly.
        ''' </summary>
        Function CalculateNewImageSize(ByVal originalSize As Size, ByVal angle As Double) As Size
        Function RecalcularEsquinasRotadas(ByVal originalSize As Size, ByVal esquinas As IEsquinas, ByVal anguloClockWise As Single, ByVal newSize As Size) As IEsquinas

        Property Configuracion() As Recortar
    End Interface
End Namespace
