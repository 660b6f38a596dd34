Namespace Interfaces
    ''' <summary>
    ''' Funciones que el agente atiende; Agent.ImplementedFunctions devuelve sus nombres.
    ''' </summary>
    Public Interface IImplementedFunctions
        Function CanIRun(ByVal ProductName As String, ByVal VersionId As Integer, ByVal MayorVersion As Integer, ByVal ModeId As Integer) As IResponse
        Function CanIRunWithoutUI(ByVal ProductName As String, ByVal VersionId As Integer, ByVal MayorVersion As Integer, ByVal ModeId As Integer, ByVal UserName As String, ByVal Password As String) As IResponse
        Function CanIRunBackwardCompatibility(ByVal ProductName As String, ByVal VersionId As Integer, ByVal MayorVersion As Integer, ByVal ModeId As Integer, ByVal ExtraData As String) As IResponse
        Function CanIUpdate(ByVal ProductName As String, ByVal MayorVersion As Integer, ByVal ModeId As Integer) As IResponse
        Function GiveMeMyIdComputer() As IResponse
        Function HaveIRight(ByVal ProductName As String, ByVal MayorVersion As Integer) As IResponse
        Function GetServerInformation() As IResponse
    End Interface
End Namespace
