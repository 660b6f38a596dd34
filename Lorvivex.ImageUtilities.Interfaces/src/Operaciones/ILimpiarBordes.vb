' Declares border cleaning with matching overloads for Bitmap and AForge UnmanagedImage. Each
' image type can be cleaned in one call from a scale factor. It can also be cleaned in two calls:
' ObtenerPuntos2Borrar yields the points, which the list-taking LimpiarBordes overload then
' accepts.
Imports System.Collections.Generic
Imports System.Drawing
Imports Lorvivex.ImageUtilities.Configuracion
Imports AForge
Imports AForge.Imaging

Namespace Operaciones
    Public Interface ILimpiarBordes
        ReadOnly Property Configuracion() As LimpiezaDeBordes

        Function LimpiarBordes(ByVal bmp As Bitmap, ByVal factorEscala As Single) As Bitmap
        Function ObtenerPuntos2Borrar(ByVal bmp As Bitmap, ByVal factorEscala As Single) As List(Of IntPoint)
        Function LimpiarBordes(ByVal bmp As Bitmap, ByVal listaPuntosBorrar As List(Of IntPoint)) As Bitmap

        Function LimpiarBordes(ByVal img As UnmanagedImage, ByVal factorEscala As Single) As UnmanagedImage
        Function ObtenerPuntos2Borrar(ByVal img As UnmanagedImage, ByVal factorEscala As Single) As List(Of IntPoint)
        Function LimpiarBordes(ByVal img As UnmanagedImage, ByVal listaPuntosBorrar As List(Of IntPoint)) As UnmanagedImage
    End Interface
End Namespace
