' Declares a two-state bitmap: a Pixels grid of Blanco or Pintado values, plus separate point
' lists for painted and blank pixels.
Imports System.Collections.Generic
Imports AForge

Namespace Utilities
    Public Enum PixelBinaryEnum
        Blanco
        Pintado
    End Enum

    Public Interface IBinaryBitmap
        Property Width() As Int32
        Property Height() As Int32
        Property Pixels() As PixelBinaryEnum(,)
        Property ListaPintados() As List(Of IntPoint)
        Property ListaBlancos() As List(Of IntPoint)
    End Interface
End Namespace
