Namespace DigiIdentidad.OMR.Acuses
    ''' <summary>
    ''' Indica el tipo de estado para cada casilla
    ''' </summary>
    Public Enum EstadoMarcaEnum
        ''' <summary>
        ''' Indica que no esta marcada
        ''' </summary>
        NoMarcada = 0
        ''' <summary>
        ''' Indica que se considera dudosa la marca
        ''' </summary>
        Dudosa = 1
        ''' <summary>
        ''' Indica que la marca tiene una certeza que esta marcada
        ''' </summary>
        Marcada = 2
    End Enum
End Namespace
