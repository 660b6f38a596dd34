' Declares one helper that returns a pixel-format-converted clone of a Bitmap.
Imports System.Drawing

Namespace Utilities
    Public Interface IUtlBitmap
        Function ClonarConvertirPixelFormat(ByVal bmp As Bitmap) As Bitmap
    End Interface
End Namespace
