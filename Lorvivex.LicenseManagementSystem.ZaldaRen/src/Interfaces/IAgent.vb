Namespace Interfaces
    ''' <summary>
    ''' Punto de entrada del agente: la función se pide por su nombre (Main.Agent).
    ''' </summary>
    Public Interface IAgent
        Function InvokeFunction(ByVal FunctionName As String, ByRef params() As String) As IResponse
        Function ImplementedFunctions() As String()
    End Interface
End Namespace
