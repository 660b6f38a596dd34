Imports System.Xml.Serialization
Imports Lorvivex.DigiIdentidad.Core.Utilidades

Namespace Configuracion

''' <summary>
''' Este clase se corresponde con la etiqueta section de los archivos de configuracion,
''' y acumula los diferentes valores de configuración relacionados semánticamente
''' </summary>
''' <remarks>La clase SistemaDeConfiguracion, encargada de administrar de gestionar las secciones y valores
''' de configuración, opera con una lista de estas clases</remarks>
<System.Serializable()> _
Public Class SeccionDeConfiguracion
    Implements ISeccionDeConfiguracion

    ''' <summary>
    ''' Parameterless so it can be built with an object initializer, as
    ''' CrearNuevaSeccionDeConfiguración does. Valores starts as an empty list, so values can be
    ''' added at once without assigning a list first.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Nombre de la sección
    ''' </summary>
    Public Property Nombre() As String Implements ISeccionDeConfiguracion.Nombre

    ''' <summary>
    ''' Descripcion de la Seccion
    ''' </summary>
    Public Property Descripcion() As String Implements ISeccionDeConfiguracion.Descripcion

    ''' <summary>
    ''' Lista de objetos ValorDeConfiguracion que representan los diferentes valores que forman esta sección
    ''' </summary>
    Public Property Valores() As List(Of ValorDeConfiguracion) = New List(Of ValorDeConfiguracion) Implements ISeccionDeConfiguracion.Valores

End Class
End Namespace
