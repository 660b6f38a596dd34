#Region "Imports"
Imports System
Imports System.io
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

#End Region

#Region "Interfaces del sistema de configuración"

''' <summary>
''' Configuration held as named sections of keyed values. Sections and values can be created, looked
''' up and checked for existence, and the whole set can be saved to or loaded from a file path.
''' </summary>
Friend Interface ISistemaDeConfiguracion
    Property NombreDeAplicacion() As String
    Property Descripción() As String
    ''' <summary>
    ''' Lookups return interface types, so callers depend on the contracts below rather than on
    ''' concrete classes.
    ''' </summary>
    Function LeerSeccionDeConfiguracion(ByVal NombreSeccion As String) As ISeccionDeConfiguracion
    Function LeerValorDeConfiguracion(ByVal NombreSeccion As String, ByVal ClaveDelValor As String) As IValorDeConfiguracion
    Function ExisteSeccionDeConfiguracion(ByVal NombreSeccion As String) As Boolean
    Function ExisteValorDeConfiguracion(ByVal NombreSeccion As String, ByVal ClaveDelValor As String) As Boolean
    Sub CrearNuevaSeccionDeConfiguración(ByVal NombreSeccion As String, ByVal Descripción As String)
    ''' <summary>
    ''' Every field of a value, including the extra data, is passed as a plain string.
    ''' </summary>
    Sub AnadirNuevoValorDeConfiguracion(ByVal NombreSeccion As String, ByVal Clave As String, ByVal Valor As String, ByVal Descripcion As String, ByVal DatosAdicionales As String)
    Sub GuardarAArchivo(ByVal Path As String)
    Sub CargarDesdeArchivo(ByVal Path As String)
End Interface

Public Interface ISeccionDeConfiguracion
    Property Nombre() As String
    Property Descripcion() As String
    ''' <summary>
    ''' The list is typed to the concrete Configuracion.ValorDeConfiguracion class, not to
    ''' IValorDeConfiguracion.
    ''' </summary>
    Property Valores() As List(Of Configuracion.ValorDeConfiguracion)
End Interface

Public Interface IValorDeConfiguracion
    Property Clave() As String
    Property Valor() As String
    Property Descripcion() As String
    Property DatosAdicionales() As String
End Interface

#End Region
