' Positions of a point relative to a line, as returned by IUtlGeometria.SituacionPuntoRecta.
Namespace Utilities
    ''' <summary>
    ''' Nonzero values are distinct bits, so 2 Or 8 gives 10, which matches no single member.
    ''' </summary>
    Public Enum SituacionPuntoRectaEnum
        NoDefinida = 0
        PuntoPerteneceRecta = 1
        PuntoEncimaRecta = 2
        PuntoDebajorecta = 4
        PuntoIzquierdaRecta = 8
        PuntoDerechaRecta = 16
    End Enum
End Namespace
