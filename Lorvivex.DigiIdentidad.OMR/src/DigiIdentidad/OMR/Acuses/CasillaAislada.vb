Namespace DigiIdentidad.OMR.Acuses
''' <summary>
''' Located by offset and size instead of by a row of the grid.
''' </summary>
Public Class CasillaAislada
    Inherits Casilla

    'Para cada Acuse de recibo, existe almenos un selector personalizado.
    'También existen casillas aisladas, realmente son selectores personalizados.
    Property DesplazamientoX As Single
    Property DesplazamientoY As Single

    Property AnchoCasilla As Single
    Property AltoCasilla As Single

    ''' <summary>
    ''' Parameterless constructor, as XmlSerializer requires.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(tipoCasilla As CasillaTypeEnum, etiqueta As String)
        MyBase.New(tipoCasilla, etiqueta)
    End Sub
End Class
End Namespace
