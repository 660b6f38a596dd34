' Declares matching of measured side lengths in millimetres against known sizes, by
' identification, best match or a list of matches, plus pixel-millimetre conversion.
Namespace Utilities

    Public Interface IUtlTamañosConocidos
        Property dpi() As Int32
        Function IdentificarEnMm(ByVal lado1enMm As Int32, ByVal lado2enMm As Int32) As Configuracion.TamañoConocido
        Function BestMatchMm(ByVal lado1enMm As Int32, ByVal lado2enMm As Int32) As TamañoConocidoMatch
        Function TestMm(ByVal lado1enMm As Int32, ByVal lado2enMm As Int32) As List(Of TamañoConocidoMatch)

        Function DpiToMm(ByVal numeroPixels As Int32) As Single
        Function MmToDpi(ByVal numeroMm As Int32) As Single
    End Interface
End Namespace
