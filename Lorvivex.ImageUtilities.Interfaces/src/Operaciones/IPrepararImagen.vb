' Declares image preparation that returns a PreparedImageInfo, the input type IAgruparPixels
' takes. BitmapPreparado carries that same type, and border cleaning is exposed through
' ObjLimpiarBordes.
Imports System.Drawing
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

Namespace Operaciones
    Public Interface IPrepararImagen
        Event BitmapPreparado(ByVal bitmapPreparado As PreparedImageInfo)
        Function ProcessImage(ByVal bmp As Bitmap) As PreparedImageInfo
        ''' <summary>
        ''' Integer and Single overloads are chosen by argument type: passing 300 selects the dpi
        ''' version, and 0.5F selects the scale-factor one. Either can be paired with the
        ''' skip-filters flag.
        ''' </summary>
        Function ProcessImage(ByVal bmp As Bitmap, ByVal dpiSalida As Integer) As PreparedImageInfo
        Function ProcessImage(ByVal bmp As Bitmap, ByVal factorEscala As Single) As PreparedImageInfo
        Function ProcessImage(ByVal bmp As Bitmap, ByVal doNotApplyFilters As Boolean) As PreparedImageInfo
        Function ProcessImage(ByVal bmp As Bitmap, ByVal dpiSalida As Integer, ByVal doNotApplyFilters As Boolean) As PreparedImageInfo
        Function ProcessImage(ByVal bmp As Bitmap, ByVal factorEscala As Single, ByVal doNotApplyFilters As Boolean) As PreparedImageInfo
        ReadOnly Property ObjLimpiarBordes() As ILimpiarBordes
    End Interface
End Namespace
