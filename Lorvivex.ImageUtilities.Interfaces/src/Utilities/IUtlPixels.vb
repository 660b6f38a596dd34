' Declares pixel tests and counts over two kinds of image. On a Bitmap, a pixel is judged by a
' luminosity-percentage threshold. On an IBinaryBitmap, each pixel is already Blanco or Pintado.
' Regions are given as a Rectangle or a point list. EsLineaBlanca and EsColumnaBlanca test one row
' or column inside r0 against a percentage. DevolverSiguientesLineas and
' DevolverSiguientesColumnas take the same inputs plus a blank-or-not flag and a minimum band
' width, and return an Int32.
Imports System
Imports System.Collections.Generic
Imports AForge
Imports System.Drawing

Namespace Utilities
    Public Interface IUtlPixels
        Function ContarPixelsNoBlancos(ByVal r As Rectangle, ByVal bmp As Bitmap, ByVal PctgMinLuminosidadParaBlanco As Single) As Int32
        Function ContarPixelsNoBlancos(ByVal puntos As List(Of IntPoint), ByVal bmp As Bitmap, ByVal PctgMinLuminosidadParaBlanco As Single) As Int32
        Function ContarPixelsNoBlancos(ByVal r As Rectangle, ByVal binBitmap As IBinaryBitmap) As Int32

        Function ContarPixelsBlancos(ByVal r As Rectangle, ByVal binBitmap As IBinaryBitmap) As Int32
        Function ContarPixelsBlancos(ByVal puntos As List(Of IntPoint), ByVal binBitmap As IBinaryBitmap) As Int32
        Function ContarPixelsBlancos(ByVal puntos As List(Of IntPoint), ByVal bmp As Bitmap, ByVal PctgMinLuminosidadParaBlanco As Single) As Int32

        Function EsBlanco(ByVal x As Int32, ByVal y As Int32, ByVal bmp As Bitmap, ByVal pctgMinLuminosidadParaBlanco As Single) As Boolean
        Function EsBlanco(ByVal c As Color, ByVal pctgMinLuminosidadParaBlanco As Single) As Boolean

        Function EsLineaBlanca(ByVal y As Int32, ByVal r0 As Rectangle, ByVal binBitmap As IBinaryBitmap, ByVal pctgParaLineaBlanca As Single) As Boolean
        Function DevolverSiguientesLineas(ByVal y As Int32, ByVal r0 As Rectangle, ByVal bEsBlanca As Boolean, ByVal binBitmap As IBinaryBitmap, ByVal pctgParaLineaBlanca As Single, ByVal anchoMinimoFranja As Int32) As Int32
        Function EsColumnaBlanca(ByVal x As Int32, ByVal r0 As Rectangle, ByVal binBitmap As IBinaryBitmap, ByVal pctgParaColumnaBlanca As Single) As Boolean
        Function DevolverSiguientesColumnas(ByVal x As Int32, ByVal r0 As Rectangle, ByVal bEsBlanca As Boolean, ByVal binBitmap As IBinaryBitmap, ByVal pctgParaColumnaBlanca As Single, ByVal anchoMinimoFranja As Int32) As Int32

        Function EsPuntoNegro(ByVal p As IntPoint, ByVal binBitmap As IBinaryBitmap, ByVal radioMenor As Int32, ByVal radioMayor As Int32) As Boolean
        ''' <summary>
        ''' This overload adds an IUtlRaster and a bounding rectangle, the same pairing that
        ''' IUtlRaster's RasterAnilloExcluirOutOfBounds accepts.
        ''' </summary>
        Function EsPuntoNegro(ByVal p As IntPoint, ByVal binBitmap As IBinaryBitmap, ByVal radioMenor As Int32, ByVal radioMayor As Int32, ByVal utlRaster As IUtlRaster, ByVal rectanguloBordes As Rectangle) As Boolean

        ''' <summary>
        ''' The overloads return the colors of a Bitmap or an UnmanagedImage as a two-dimensional
        ''' Color array.
        ''' </summary>
        Function GetColorMatrix(ByVal bmp As Bitmap) As Color(,)
        Function GetColorMatrix(ByVal img As AForge.Imaging.UnmanagedImage) As Color(,)

    End Interface
End Namespace
