' STAND-IN for the licence server (the WCF service behind Lorvivex.LicenseManagementSystem.ServiceProxy),
' which cannot be had. It ALWAYS REFUSES: it hands out no licence file, rejects every login and
' every licence request, and changes nothing on its side. No key or licence file is made here.
Imports Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts
Imports Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Main

Namespace Lorvivex.LicenseManagementSystem.ServiceProxy

    Public Interface IServiceFactory
        Function CreateMasterLicensesWebservice() As IMasterLicensesWebservice
        Sub CloseAndDispose(ByVal service As IMasterLicensesWebservice)
    End Interface

    Public Interface IMasterLicensesWebservice
        Function GetLicenseFile(ByVal computer As POCOComputers, ByVal version As POCOVersions) As Byte()
        Function GetDisplayLists() As POCODisplaylistsview()
        Function RecoveryClientData(ByVal client As POCOClients, ByVal user As POCOUsers) As POCOClients
        Function GetComputersByClientCIF(ByVal client As POCOClients) As POCOComputers()
        Function MakeRequests(ByVal computer As POCOComputers, ByVal untrustedClient As POCOUntrustedclients, ByVal requests As POCORequests()) As POCOResponseToRequest()
        Function LoginDistributor(ByVal distributor As POCODistributors) As POCODistributors
        Function MainRequestAgent(ByVal request As RequestFromAgentInformation, ByVal untrustedClient As POCOUntrustedclients) As POCOResponseToRequest
        Function LoginClient(ByVal client As POCOClients) As Boolean
        Function BackwardcompatibilityProcess(ByVal computer As POCOComputers, ByVal oldIdUniques As String(), ByVal versionId As Integer, ByVal modeId As Integer, ByVal agentId As Integer, ByVal extraData As String) As String
        Function ComputerChangeIdUnique(ByVal oldIdUnique As String, ByVal newIdUnique As String, ByVal user As POCOUsers) As Boolean
    End Interface

    ''' <summary>Hands out the refusing service; nothing to close.</summary>
    Public Class ServiceFactory
        Implements IServiceFactory

        Public Function CreateMasterLicensesWebservice() As IMasterLicensesWebservice Implements IServiceFactory.CreateMasterLicensesWebservice
            Return New RefusingMasterLicensesWebservice()
        End Function

        Public Sub CloseAndDispose(ByVal service As IMasterLicensesWebservice) Implements IServiceFactory.CloseAndDispose
        End Sub
    End Class

    ''' <summary>The licence server's answers: every one a refusal.</summary>
    Public Class RefusingMasterLicensesWebservice
        Implements IMasterLicensesWebservice

        Private Const Refused As String = "Licence server stand-in: request refused"

        Public Function GetLicenseFile(ByVal computer As POCOComputers, ByVal version As POCOVersions) As Byte() Implements IMasterLicensesWebservice.GetLicenseFile
            Return Nothing
        End Function

        Public Function GetDisplayLists() As POCODisplaylistsview() Implements IMasterLicensesWebservice.GetDisplayLists
            Return New POCODisplaylistsview() {}
        End Function

        Public Function RecoveryClientData(ByVal client As POCOClients, ByVal user As POCOUsers) As POCOClients Implements IMasterLicensesWebservice.RecoveryClientData
            Return Nothing
        End Function

        Public Function GetComputersByClientCIF(ByVal client As POCOClients) As POCOComputers() Implements IMasterLicensesWebservice.GetComputersByClientCIF
            Return New POCOComputers() {}
        End Function

        Public Function MakeRequests(ByVal computer As POCOComputers, ByVal untrustedClient As POCOUntrustedclients, ByVal requests As POCORequests()) As POCOResponseToRequest() Implements IMasterLicensesWebservice.MakeRequests
            Return requests.Select(Function(r) Rejection()).ToArray()
        End Function

        Public Function LoginDistributor(ByVal distributor As POCODistributors) As POCODistributors Implements IMasterLicensesWebservice.LoginDistributor
            Return Nothing
        End Function

        Public Function MainRequestAgent(ByVal request As RequestFromAgentInformation, ByVal untrustedClient As POCOUntrustedclients) As POCOResponseToRequest Implements IMasterLicensesWebservice.MainRequestAgent
            Return Rejection()
        End Function

        Public Function LoginClient(ByVal client As POCOClients) As Boolean Implements IMasterLicensesWebservice.LoginClient
            Return False
        End Function

        Public Function BackwardcompatibilityProcess(ByVal computer As POCOComputers, ByVal oldIdUniques As String(), ByVal versionId As Integer, ByVal modeId As Integer, ByVal agentId As Integer, ByVal extraData As String) As String Implements IMasterLicensesWebservice.BackwardcompatibilityProcess
            Return Refused
        End Function

        Public Function ComputerChangeIdUnique(ByVal oldIdUnique As String, ByVal newIdUnique As String, ByVal user As POCOUsers) As Boolean Implements IMasterLicensesWebservice.ComputerChangeIdUnique
            Return False
        End Function

        Private Shared Function Rejection() As POCOResponseToRequest
            Return New POCOResponseToRequest With {.HasBeenAcepted = False, .ShortDescription = Refused, .LongDescription = "No licence is granted by this stand-in."}
        End Function
    End Class

End Namespace
