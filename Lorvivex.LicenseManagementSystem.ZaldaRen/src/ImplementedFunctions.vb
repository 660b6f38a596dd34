' Exposes the licensing queries through a class hidden from COM. Each method first writes a trace
' line to the log file. It then resolves a controller from the shared AgentIoC container and hands
' its arguments straight through, so the container must be set up before any call. Every method
' returns an IResponse: the XML controller's result is returned as is, while server information is
' wrapped into an IResponse first.
Imports System.Runtime.InteropServices
Imports Microsoft.Practices.Unity
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces
''' <summary>
''' ComVisible(False) keeps this class out of COM registration even if the assembly as a whole is
''' COM-visible.
''' </summary>
<ComVisible(False)>
Public Class ImplementedFunctions
    Implements Interfaces.IImplementedFunctions

    Public Function CanIRun(ByVal ProductName As String, ByVal VersionId As Integer, ByVal MayorVersion As Integer, ByVal ModeId As Integer) As Interfaces.IResponse Implements Interfaces.IImplementedFunctions.CanIRun
        ' The log line is written before the container is touched, so a trace exists even when
        ' resolution or the controller throws.
        LogModule.LogToFile("ImplementedFunctions -> CanIRun")
        ' The controller is resolved on every call and never cached here, so whichever
        ' registration AgentIoC holds at call time answers the query.
        Return AgentIoC.Container.Resolve(Of IXMLController).CanRunProgram(ProductName, VersionId, MayorVersion, ModeId)
    End Function

    Public Function CanIRunWithoutUI(ByVal ProductName As String, ByVal VersionId As Integer, ByVal MayorVersion As Integer, ByVal ModeId As Integer, ByVal UserName As String, ByVal Password As String) As Interfaces.IResponse Implements Interfaces.IImplementedFunctions.CanIRunWithoutUI
        LogModule.LogToFile("ImplementedFunctions -> CanIRunWithoutUI")
        Return AgentIoC.Container.Resolve(Of IXMLController).CanIRunWithoutUI(ProductName, VersionId, MayorVersion, ModeId, UserName, Password)
    End Function

    Public Function CanIRunBackwardCompatibility(ByVal ProductName As String, ByVal VersionId As Integer, ByVal MayorVersion As Integer, ByVal ModeId As Integer, ByVal ExtraData As String) As Interfaces.IResponse Implements Interfaces.IImplementedFunctions.CanIRunBackwardCompatibility
        LogModule.LogToFile("ImplementedFunctions -> CanIRunBackwardCompatibility")
        Return AgentIoC.Container.Resolve(Of IXMLController).CanIRunBackwardCompatibility(ProductName, VersionId, MayorVersion, ModeId, ExtraData)
    End Function

    ''' <summary>
    ''' Unlike the run checks, the update check takes no VersionId, only the major version and mode.
    ''' </summary>
    Public Function CanIUpdate(ByVal ProductName As String, ByVal MayorVersion As Integer, ByVal ModeId As Integer) As Interfaces.IResponse Implements Interfaces.IImplementedFunctions.CanIUpdate
        LogModule.LogToFile("ImplementedFunctions -> CanIUpdate")
        Return AgentIoC.Container.Resolve(Of IXMLController).CanUpdateProgram(ProductName, MayorVersion, ModeId)
    End Function

    Public Function GiveMeMyIdComputer() As Interfaces.IResponse Implements Interfaces.IImplementedFunctions.GiveMeMyIdComputer
        LogModule.LogToFile("ImplementedFunctions -> GiveMeMyIdComputer")
        Return AgentIoC.Container.Resolve(Of IXMLController).GiveMeMyIdComputer
    End Function

    Public Function HaveIRight(ByVal ProductName As String, ByVal MayorVersion As Integer) As Interfaces.IResponse Implements Interfaces.IImplementedFunctions.HaveIRight
        LogModule.LogToFile("ImplementedFunctions -> HaveIRight")
        Return AgentIoC.Container.Resolve(Of IXMLController).HaveIRight(ProductName, MayorVersion)
    End Function

    ' Devuelve informacion del servidor al que se conecta
    Public Function GetServerInformation() As Interfaces.IResponse Implements Interfaces.IImplementedFunctions.GetServerInformation
        LogModule.LogToFile("ImplementedFunctions -> GetServerInformation")
        ' The controller's ServerInformation is passed through Main.ResponseStore to turn it into
        ' the IResponse that callers of this interface expect.
        Return Main.ResponseStore.CreateIResponseFromServerInformation(AgentIoC.Container.Resolve(Of IInformationController).ServerInformation)
    End Function

End Class
