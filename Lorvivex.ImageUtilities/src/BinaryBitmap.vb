' Turns a Bitmap or an AForge UnmanagedImage into a two-state pixel grid. An IUtlPixels helper
' first reads each pixel's colour into a matrix. GetResult then asks that helper's EsBlanco, using
' the caller's luminosity threshold, whether each pixel is Blanco or Pintado. Both constructors
' set Width and Height, then fill Pixels, and only then call ConstruirListas, which needs all
' three to be set.
Imports System.Drawing
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports AForge
Public Class BinaryBitmap
    Implements IBinaryBitmap
    Public Property Width As Integer Implements IBinaryBitmap.Width
    Public Property Height As Integer Implements IBinaryBitmap.Height
    ''' <summary>
    ''' Indexed as (x, y), column first, with Width by Height entries.
    ''' </summary>
    Public Property Pixels As PixelBinaryEnum(,) Implements IBinaryBitmap.Pixels
    ' Lo pongo intPoint porque así me es más cómodo luego (actualmente no lo aprovecho...)
    ''' <summary>
    ''' Lista de pixels pintados ("negros"), ordenados por filas.
    ''' </summary>
    Public Property ListaPintados As List(Of IntPoint) Implements IBinaryBitmap.ListaPintados
    Public Property ListaBlancos As List(Of IntPoint) Implements IBinaryBitmap.ListaBlancos

    Public Sub New(bmp As Bitmap, pctgMinLuminosidadParaBlanco As Single)
        Width = bmp.Width
        Height = bmp.Height
        Pixels = BitmapPixelsToArray(bmp, pctgMinLuminosidadParaBlanco)
        ConstruirListas()
    End Sub

    Public Sub New(img As AForge.Imaging.UnmanagedImage, pctgMinLuminosidadParaBlanco As Single)
        Width = img.Width
        Height = img.Height
        Pixels = BitmapPixelsToArray(img, pctgMinLuminosidadParaBlanco)
        ConstruirListas()
    End Sub
    ''' <summary>
    ''' Puts every pixel into exactly one of the two lists, so their counts add up to Width *
    ''' Height. The outer loop runs over y, so both lists come out row by row, left to right within
    ''' a row. A zero-wide or zero-high image leaves both lists empty.
    ''' </summary>
    Private Sub ConstruirListas()
        ListaBlancos = New List(Of IntPoint)
        ListaPintados = New List(Of IntPoint)
        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                If Pixels(x, y) = PixelBinaryEnum.Blanco Then
                    ListaBlancos.Add(New AForge.IntPoint(x, y))
                Else
                    ListaPintados.Add(New AForge.IntPoint(x, y))
                End If
            Next
        Next
    End Sub

    Private Function BitmapPixelsToArray(bmp As Bitmap, pctgMinLuminosidadParaBlanco As Single) As PixelBinaryEnum(,)
        ' The Bitmap path gets its helper from the factory, while the UnmanagedImage path below
        ' builds ClsUtlPixels directly.
        Dim optUtlPixels As IUtlPixels = Interfaces.ImageUtilitiesFactory.NewUtlPixels
        ' Procesar todos los pixels de la imagen original
        Dim colors = optUtlPixels.GetColorMatrix(bmp)
        Return GetResult(bmp.Width, bmp.Height, pctgMinLuminosidadParaBlanco, optUtlPixels, colors)
    End Function
    Private Function BitmapPixelsToArray(img As AForge.Imaging.UnmanagedImage, pctgMinLuminosidadParaBlanco As Single) As PixelBinaryEnum(,)
        Dim optUtlPixels As IUtlPixels = New ClsUtlPixels
        ' Procesar todos los pixels de la imagen original
        Dim colors = optUtlPixels.GetColorMatrix(img)
        Return GetResult(img.Width, img.Height, pctgMinLuminosidadParaBlanco, optUtlPixels, colors)
    End Function

    Private Function GetResult(imgWidth As Integer, imgHeight As Integer, pctgMinLuminosidadParaBlanco As Single, utlPixels As IUtlPixels, arrAllPixelColor As Color(,)) As PixelBinaryEnum(,)
        ' VB array bounds are upper indices, so this is imgWidth by imgHeight entries. The colour
        ' matrix is read at every (x, y) in that range, so it must be indexed the same way and be
        ' at least that large.
        Dim arrPx(imgWidth - 1, imgHeight - 1) As PixelBinaryEnum

        For x As Integer = 0 To imgWidth - 1
            For y As Integer = 0 To imgHeight - 1
                ' Anything EsBlanco rejects becomes Pintado; there is no third state.
                If utlPixels.EsBlanco(arrAllPixelColor(x, y), pctgMinLuminosidadParaBlanco) Then
                    arrPx(x, y) = PixelBinaryEnum.Blanco
                Else
                    arrPx(x, y) = PixelBinaryEnum.Pintado
                End If
            Next
        Next
        Return arrPx
    End Function
End Class
