' Acts as the agent's client for the master licenses web service. Each method asks the factory for
' a new proxy, fills contract objects from its arguments or from AgentConfig.Instance, and makes
' one service call. Most methods then hand the proxy to CloseAndDispose. The factory is the only
' shared state and is set once by a constructor. TryDownloadLicenseFile is the one method that
' catches errors, and it passes the downloaded bytes to TrySaveLicenseFile; in the other methods,
' service exceptions reach the caller.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Practices.Unity
Imports Lorvivex.LicenseManagementSystem.Misc.Main
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Main
Imports Lorvivex.LicenseManagementSystem.ServiceProxy

Namespace Controllers

    ''' <summary>
    ''' Keeps this class out of COM type exposure, even if the assembly as a whole is COM-visible.
    ''' </summary>
    <ComVisible(False)>
    Public Class WebServicesController
        Implements IWebServicesController
        ''' <summary>
        ''' Source of every proxy this controller uses; it is assigned only in a constructor and
        ''' never replaced.
        ''' </summary>
        Private ReadOnly _ServiceFactory As ServiceProxy.IServiceFactory

        ''' <summary>
        ''' Default path: the factory comes from the AgentIoC container, so that container must be
        ''' configured before this constructor runs.
        ''' </summary>
        Public Sub New()
            _ServiceFactory = AgentIoC.Container.Resolve(Of IServiceFactory)()
        End Sub

        ''' <summary>
        ''' Lets the caller supply the factory directly instead of going through the AgentIoC
        ''' container.
        ''' </summary>
        Public Sub New(ServiceFactory As IServiceFactory)
            _ServiceFactory = ServiceFactory
        End Sub


        ''' <summary>
        ''' Returns False when the service returns Nothing or when any step throws, including the
        ''' proxy call. True only means bytes arrived; the save step reports no failures.
        ''' </summary>
        Public Function TryDownloadLicenseFile() As Boolean Implements IWebServicesController.TryDownloadLicenseFile
            Try
                Dim MasterLicenseWebservice As ServiceProxy.IMasterLicensesWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
                Dim po_datos_version As New ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOVersions
                Dim po_datos_ordenador As New ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOComputers
                Global.Lorvivex.LicenseManagementSystem.Misc.Main.MiscIoC.Container.Resolve(Of Global.Lorvivex.LicenseManagementSystem.Misc.ILicenseFile)()
                Dim bytearray As Byte() = Nothing
                ' IDAgent is a configuration string; if it is not a valid integer, Parse throws
                ' and the Catch turns that into False.
                po_datos_version.Id = Integer.Parse(AgentConfig.Instance.IDAgent)
                po_datos_ordenador.IdUnique = AgentConfig.Instance.IdUniqueComputer
                bytearray = MasterLicenseWebservice.GetLicenseFile(po_datos_ordenador, po_datos_version)
                ' A zero-length array is not Nothing, so it passes this check, and each
                ' destination file is then truncated to empty.
                If IsNothing(bytearray) Then
                    Return False
                End If
                TrySaveLicenseFile(bytearray)

                _ServiceFactory.CloseAndDispose(MasterLicenseWebservice)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Writes the same bytes to each configured destination in turn. FileMode.Create makes a
        ''' new file or overwrites an existing one. An error on one path is swallowed, and the loop
        ''' moves on to the next path.
        ''' </summary>
        Public Sub TrySaveLicenseFile(bytearray As Byte()) Implements IWebServicesController.TrySaveLicenseFile

            For Each item In AgentConfig.Instance.LicenseFileDestinationPathList
                Try
                    ' A missing directory or denied access throws here and lands in the empty
                    ' Catch, so the caller gets no signal and later paths are still tried.
                    Dim _FileStream As New FileStream(item, FileMode.Create, FileAccess.Write)
                    _FileStream.Write(bytearray, 0, bytearray.Length)
                    _FileStream.Close()
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Unlike TryDownloadLicenseFile, nothing here is caught, so service errors propagate to
        ''' the caller.
        ''' </summary>
        Public Function TryDownloadDisplayLists() As IEnumerable(Of ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCODisplaylistsview) Implements IWebServicesController.TryDownloadDisplayLists
            Dim MasterLicenseWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
            Dim value = MasterLicenseWebservice.GetDisplayLists()
            _ServiceFactory.CloseAndDispose(MasterLicenseWebservice)
            Return value
        End Function

        ''' <summary>
        ''' The same user name and password are sent twice: once inside the client object alongside
        ''' the CIF, and again as a separate user object.
        ''' </summary>
        Public Function GetClientData(Cif As String, UserName As String, Passwd As String) As ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOClients Implements IWebServicesController.GetClientData
            Dim MasterLicenseWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
            Dim POClient As New ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOClients
            POClient.CIF = Cif
            POClient.UserName = UserName
            POClient.Password = Passwd
            Dim ValueToReturn = MasterLicenseWebservice.RecoveryClientData(POClient, New ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOUsers With {.UserName = UserName, .Password = Passwd})
            _ServiceFactory.CloseAndDispose(MasterLicenseWebservice)
            Return ValueToReturn
        End Function

        ''' <summary>
        ''' Only the CIF is filled in on the client object; the service is expected to look the
        ''' computers up by it.
        ''' </summary>
        Public Function GetComputersByClientCif(Cif As String) As System.Collections.Generic.IEnumerable(Of ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOComputers) Implements IWebServicesController.GetComputersByClientCif
            Dim MasterLicenseWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
            Dim POClient As New ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOClients
            POClient.CIF = Cif
            Dim values = MasterLicenseWebservice.GetComputersByClientCIF(POClient)
            _ServiceFactory.CloseAndDispose(MasterLicenseWebservice)
            Return values
        End Function

        Public Function SendRequestList(Computer As ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOComputers, UClient As ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOUntrustedclients, ListOfRequest As System.Collections.Generic.List(Of ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCORequests)) As System.Collections.Generic.List(Of ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Main.POCOResponseToRequest) Implements IWebServicesController.SendRequestList
            ' Turns the request list into an array for the proxy call and turns the array the
            ' service returns back into a List for the caller.
            Return _ServiceFactory.CreateMasterLicensesWebservice().MakeRequests(Computer, UClient, ListOfRequest.ToArray()).ToList()
        End Function

        Public Function GetDistributor(Distributor As ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCODistributors) As ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCODistributors Implements IWebServicesController.GetDistributor
            Dim MasterLicenseWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
            Dim objectToReturn = MasterLicenseWebservice.LoginDistributor(Distributor)
            _ServiceFactory.CloseAndDispose(MasterLicenseWebservice)
            Return objectToReturn
        End Function

        ''' <summary>
        ''' Passes the request data and untrusted-client object through unchanged and returns the
        ''' service's single response.
        ''' </summary>
        Public Function MakeAnAutomaticRequest(RequestData As ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.RequestFromAgentInformation, UClient As ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOUntrustedclients) As ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Main.POCOResponseToRequest Implements IWebServicesController.MakeAnAutomaticRequest
            Dim MasterLicenseWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
            Dim RequestForAgentPOCO = MasterLicenseWebservice.MainRequestAgent(RequestData, UClient)
            _ServiceFactory.CloseAndDispose(MasterLicenseWebservice)
            Return RequestForAgentPOCO
        End Function

        ''' <summary>
        ''' Returns the service's Boolean answer as is; a service error throws instead of returning
        ''' False.
        ''' </summary>
        Public Function LoginClient(ClientUserName As String, ClientPassword As String) As Boolean Implements IWebServicesController.LoginClient
            Dim Pococlient As New ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOClients With
                {
                .UserName = ClientUserName,
                .Password = ClientPassword
            }
            Dim MasterLicenseWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
            Dim value = MasterLicenseWebservice.LoginClient(Pococlient)
            _ServiceFactory.CloseAndDispose(MasterLicenseWebservice)
            Return value
        End Function

        ''' <summary>
        ''' Sends the list of keys from CalcularClaves, together with this computer's current
        ''' identity, to the service's backward-compatibility call and returns the string the
        ''' service produces.
        ''' </summary>
        Public Function StartCompatibilityProcess(VersionId As Integer, ModeId As Integer, ExtraData As String) As String Implements IWebServicesController.StartCompatibilityProcess
            Dim ListCompatibles As List(Of String)
            Dim MasterLicenseWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
            Dim AddCompatibles = New Misc.DeprecatedIDUniqueCalculator()
            ListCompatibles = AddCompatibles.CalcularClaves
            ' The computer record is built fresh each call: LastContact is the local time now, and
            ' Name and UserName come from the running process's environment.
            Dim POCO_Computer As New ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOComputers With {
                 .IdUnique = AgentConfig.Instance.IdUniqueComputer,
                 .LastContact = Date.Now,
                 .Name = System.Environment.MachineName,
                 .UserName = System.Environment.UserName
            }
            ' CInt converts the IDAgent string; a non-numeric value throws, and the exception is
            ' not caught here.
            Dim value = MasterLicenseWebservice.BackwardcompatibilityProcess(POCO_Computer, ListCompatibles.ToArray, VersionId, ModeId, CInt(AgentConfig.Instance.IDAgent), ExtraData)
            _ServiceFactory.CloseAndDispose(MasterLicenseWebservice)
            Return value
        End Function

        ''' <summary>
        ''' Nothing is returned, so the caller learns of success only by the absence of an exception
        ''' from the service call.
        ''' </summary>
        Public Sub ComputerChangeIdUnique(oldIdUnique As String, newIdUnique As String, ClientUserName As String, ClientPassword As String) Implements IWebServicesController.ComputerChangeIdUnique
            Dim MasterLicensesWebservice = _ServiceFactory.CreateMasterLicensesWebservice()
            Dim PocoUser As New ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOUsers With {
                .UserName = ClientUserName,
                .Password = ClientPassword
            }
            MasterLicensesWebservice.ComputerChangeIdUnique(oldIdUnique, newIdUnique, PocoUser)
            _ServiceFactory.CloseAndDispose(MasterLicensesWebservice)
        End Sub
    End Class
End Namespace
