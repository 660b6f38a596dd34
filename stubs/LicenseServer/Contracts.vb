' STAND-IN for the data contracts of the licence server's client proxy
' (Lorvivex.LicenseManagementSystem.ServiceProxy), which cannot be had. Only the members that the
' licence agent (part 019) sets or reads. Written from the agent's calls.
Namespace Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts

    Public Class POCOVersions
        Public Property Id As Integer
    End Class

    Public Class POCOComputers
        Public Property IdUnique As String
        Public Property Name As String
        Public Property UserName As String
        Public Property LastContact As Date
    End Class

    Public Class POCOClients
        Public Property CIF As String
        Public Property UserName As String
        Public Property Password As String
    End Class

    Public Class POCOUsers
        Public Property UserName As String
        Public Property Password As String
    End Class

    Public Class POCODistributors
        Public Property UserName As String
        Public Property Password As String
    End Class

    ''' <summary>Datos de quien pide una licencia sin ser cliente (frmUntrustedClientData).</summary>
    Public Class POCOUntrustedclients
        Public Property Name As String
        Public Property CIF As String
        Public Property Email As String
        Public Property Phone As String
    End Class

    Public Class POCODisplaylistsview
        Public Property Id As Integer
        Public Property Name As String
    End Class

    Public Class POCORequests
        Public Property IdVersion As Integer
        Public Property IdMode As Integer
    End Class

    ''' <summary>Petición de licencia que arma el agente (XMLController.ClientCase).</summary>
    Public Class RequestFromAgentInformation
        Public Property AuthKey As String
        Public Property ClientPassword As String
        Public Property ClientUsername As String
        Public Property ComputerName As String
        Public Property ComputerUserName As String
        Public Property DistributorPassword As String
        Public Property DistributorUsername As String
        Public Property IHaveAnAuthKey As Boolean
        Public Property IdAgent As Integer
        Public Property IdLicenseType As Integer
        Public Property IdMode As Integer
        Public Property IdUniqueComputer As String
        Public Property IdVersion As Integer
        Public Property ImAClient As Boolean
        Public Property ImADistributor As Boolean
        Public Property TheLicenseIsForADistributor As Boolean
        Public Property AllowDemo As Boolean
    End Class

End Namespace

Namespace Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Main

    Public Class POCOResponseToRequest
        Public Property HasBeenAcepted As Boolean
        Public Property ShortDescription As String
        Public Property LongDescription As String
    End Class

End Namespace
