Namespace DigiIdentidad.OMR.Acuses
    ''' <summary>
    ''' Enumeración con las casilla que se podrán procesar en los Acuses de Recibido
    ''' </summary>
    ''' <remarks>No podemos quitar claves, solo podemos agregar, ya que en la base de datos, se guarda la clave relacionada con cada tipo seleccionado</remarks>
    Public Enum CasillaTypeEnum
        No_definida = 0
        EntregadoDomicilio = 1
        DireccionIncorrecta = 2
        ''' <summary>
        ''' Keys are persisted, so existing numbers must never change; 3 is unused and these
        ''' variants take 31 and 32.
        ''' </summary>
        AusenteReparto1 = 31
        AusenteReparto2 = 32
        Desconocido = 4
        Fallecido = 5
        Rehusado = 6
        NoSeHaceCargo1 = 7
        EntregadoEnLista = 8
        NoEntregadoEnLista = 9
        NoSeHaceCargo2 = 33
        AvisoLlegadaBuzon = 81
        Personalizada = -1
    End Enum

End Namespace
