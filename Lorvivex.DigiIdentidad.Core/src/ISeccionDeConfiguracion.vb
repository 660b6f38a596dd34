''' <summary>
''' A section of the configuration file: its name, description and values (copied from the update
''' agent's own configuration system, which has the same sections).
''' </summary>
Public Interface ISeccionDeConfiguracion

    Property Nombre As String
    Property Descripcion As String
    Property Valores As List(Of Configuracion.ValorDeConfiguracion)

End Interface
