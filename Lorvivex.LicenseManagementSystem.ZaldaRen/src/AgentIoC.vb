Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces
Imports Lorvivex.LicenseManagementSystem.ServiceProxy

''' <summary>
''' Contenedor del agente: de aquí resuelven Agent, ImplementedFunctions, los controladores y
''' ResponseStore sus piezas. Cada Resolve da un objeto nuevo.
''' </summary>
Public NotInheritable Class AgentIoC
    Public Shared ReadOnly Property Container As IUnityContainer = CreateContainer()

    Private Sub New()
    End Sub

    Private Shared Function CreateContainer() As IUnityContainer
        Dim c As IUnityContainer = New UnityContainer()
        c.RegisterType(Of IImplementedFunctions, ImplementedFunctions)()
        c.RegisterType(Of IXMLController, Controllers.XMLController)()
        c.RegisterType(Of IWebServicesController, Controllers.WebServicesController)()
        c.RegisterType(Of IInformationController, Controllers.InformationController)()
        c.RegisterType(Of IResponse, Main.Response)()
        c.RegisterType(Of IServiceFactory, ServiceFactory)()
        Return c
    End Function
End Class
