''' <summary>
''' A dictionary of correct terms, each with the wrong spellings that OCR gives for it (DicTerminos),
''' and the look-ups that correct a read word against it. DiccionarioGenerico is the class behind it.
''' </summary>
<System.Runtime.InteropServices.Guid("2D9473DC-3E98-465E-B8BC-A0509DCD5883")>
Public Interface IDiccionarioGenerico

    Property DicTerminos As HashtableXMLSerializable
    Property Sensibilidad As Integer

    Sub EstablecerSensibilidad(ByVal Sens As Integer)
    Sub Guardar()
    Sub GuardarComo(ByVal Path As String)
    Sub ForzarCarga()
    Sub EliminarClave(ByVal Clave As String)
    Sub CrearNuevaClave(ByVal Clave As String)
    Sub AnadirNuevaCorreccion(ByVal Correcta As String, ByVal Erronea As String)
    Sub EliminarCorreccion(ByVal Key As String, ByVal Correcccion As String)
    Function ObtenerListaDeClaves() As ICollection(Of String)
    Function ObtenerArrayDeClaves() As String()
    Function ExisteCorreccion(ByVal Clave As String, ByVal Correccion As String) As Boolean
    Function ObtenerListaDeCorrecciones(ByVal Clave As String) As List(Of String)
    Function ObtenerArrayDeCorrecciones(ByVal Clave As String) As String()
    Function ExisteClave(ByVal Clave As String) As Boolean
    Function ObtenerCorreccion(ByVal Palabra As String) As String
    Function ObtenerListaClavesProbables(ByVal Palabra As String) As List(Of String)
    Function ObtenerArrayClavesProbables(ByVal Palabra As String) As String()
    Function ObtenerClaveMasCercana(ByVal Palabra As String) As String
    Function CorreccionesProbablesConMismoPrincipio(ByVal Palabra As String) As List(Of String)
    Function ArrayCorreccionesProbablesConMismoPrincipio(ByVal Palabra As String) As String()
    Function PrimeraCorreccionProbableConMismoPrincipio(ByVal Palabra As String) As String
    Function CorreccionesProbablesConMismoFinal(ByVal Palabra As String) As List(Of String)
    Function ArrayCorreccionesProbablesConMismoFinal(ByVal Palabra As String) As String()
    Function PrimeraCorreccionProbableConMismoFinal(ByVal Palabra As String) As String

End Interface
