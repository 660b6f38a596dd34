''' <summary>
''' Contract for a named configuration store of sections holding keyed entries, each with a value, a
''' description and extra data; callers can test whether a section or key exists before reading it,
''' add sections and entries, and save or load the whole store at a path.
''' </summary>
Interface ISistemaDeConfiguracion
    Property NombreDeAplicacion As String
    Property Descripción As String
    Function LeerSeccionDeConfiguracion(NombreSeccion As String) As ISeccionDeConfiguracion
    Function LeerValorDeConfiguracion(NombreSeccion As String, ClaveDelValor As String) As IValorDeConfiguracion
    Function ExisteSeccionDeConfiguracion(NombreSeccion As String) As Boolean
    Function ExisteValorDeConfiguracion(NombreSeccion As String, ClaveDelValor As String) As Boolean
    Sub CrearNuevaSeccionDeConfiguración(NombreSeccion As String, Descripción As String)
    Sub AnadirNuevoValorDeConfiguracion(NombreSeccion As String, Clave As String, Valor As String, Descripcion As String, DatosAdicionales As String)
    Sub GuardarAArchivo(Path As String)
    Sub CargarDesdeArchivo(Path As String)
End Interface
