' Holds one keyed setting inside a section: its value, a description and extra data, all stored as
' strings and marked serializable.
Namespace Configuracion
<Serializable()>
Public Class ValorDeConfiguracion
    Implements IValorDeConfiguracion
    Public Property Clave As String Implements IValorDeConfiguracion.Clave
    Public Property Valor As String Implements IValorDeConfiguracion.Valor
    Public Property Descripcion As String Implements IValorDeConfiguracion.Descripcion
    Public Property DatosAdicionales As String Implements IValorDeConfiguracion.DatosAdicionales
End Class
End Namespace
