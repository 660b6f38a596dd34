''' <summary>
''' One configuration entry: key, value, description and extra data, all held as strings.
''' </summary>
Public Interface IValorDeConfiguracion

    Property Clave As String
    Property Valor As String
    Property Descripcion As String
    Property DatosAdicionales As String

End Interface
