Imports Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts
Imports Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Main

''' <summary>
''' Llamadas del agente al servidor de licencias (Controllers.WebServicesController).
''' </summary>
Public Interface IWebServicesController
    Function TryDownloadLicenseFile() As Boolean
    Sub TrySaveLicenseFile(bytearray As Byte())
    Function TryDownloadDisplayLists() As IEnumerable(Of POCODisplaylistsview)
    Function GetClientData(Cif As String, UserName As String, Passwd As String) As POCOClients
    Function GetComputersByClientCif(Cif As String) As IEnumerable(Of POCOComputers)
    Function SendRequestList(Computer As POCOComputers, UClient As POCOUntrustedclients, ListOfRequest As List(Of POCORequests)) As List(Of POCOResponseToRequest)
    Function GetDistributor(Distributor As POCODistributors) As POCODistributors
    Function MakeAnAutomaticRequest(RequestData As RequestFromAgentInformation, UClient As POCOUntrustedclients) As POCOResponseToRequest
    Function LoginClient(ClientUserName As String, ClientPassword As String) As Boolean
    Function StartCompatibilityProcess(VersionId As Integer, ModeId As Integer, ExtraData As String) As String
    Sub ComputerChangeIdUnique(oldIdUnique As String, newIdUnique As String, ClientUserName As String, ClientPassword As String)
End Interface
