Imports System.Xml.Serialization
Imports Lorvivex.DigiIdentidad.Core.Utilidades


Namespace Configuracion

''' <summary>
''' Esta clase se corresponde con la etiqueta value de los archivos de configuración.
''' La clase SistemaDeConfiguracion opera con una lista de estas clases.
''' </summary>
<System.Serializable()> _
Public Class ValorDeConfiguracion
    Implements IValorDeConfiguracion

    ''' <summary>
    ''' Built with an object initializer in AnadirNuevoValorDeConfiguracion. Clave must be unique
    ''' within its section there, and Valor may be an empty string but not Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Clave del valor de configuracion
    ''' </summary>
    Public Property Clave() As String Implements IValorDeConfiguracion.Clave

    ''' <summary>
    ''' Valor de configuracíon
    ''' </summary>
    Public Property Valor() As String Implements IValorDeConfiguracion.Valor

    ''' <summary>
    ''' Descripción del valor de configuracíon
    ''' </summary>
    Public Property Descripcion() As String Implements IValorDeConfiguracion.Descripcion

    ''' <summary>
    ''' Datos Adicioneales. Generalmente se usarán para almacenar valores de referencia, separados por comas, punto
    ''' y coma, etc, que sirvan de guía a personas que no conozcan las claves utlizadas para configurar
    ''' </summary>
    Public Property DatosAdicionales() As String Implements IValorDeConfiguracion.DatosAdicionales

End Class
End Namespace
