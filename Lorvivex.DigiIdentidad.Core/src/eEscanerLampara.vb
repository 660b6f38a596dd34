''' <summary>
''' The scanner's lamp setting that Configuracion keeps under Escaner/Lampara: ntnTwainIdentidad
''' stores 1 for a source with a flatbed lamp and 0 otherwise.
''' </summary>
Public Enum eEscanerLampara As Integer
    Apagada = 0
    Encendida = 1
End Enum
