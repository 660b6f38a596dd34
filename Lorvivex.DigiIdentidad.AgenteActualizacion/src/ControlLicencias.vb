' Asks the license agent whether this product may update. The request carries fixed product name,
' major version and mode values, and the agent's response code is dispatched through a table to
' the matching handler of ComportamientoLicencias. The table is filled in the constructor before
' the agent is created, so it is ready before any request can be made.
Option Explicit On
Option Infer Off

Imports Lorvivex.LicenseManagementSystem
Imports Lorvivex.LicenseManagementSystem.ZaldaRen


Friend Class ControlLicencias


    Private ReadOnly _ProductName As String
    Private ReadOnly _VersionId As Integer
    Private ReadOnly _MayorVersion As Integer
    Private ReadOnly _ModeId As Integer
    ''' <summary>
    ''' Agent that performs the named license function call; created once per instance.
    ''' </summary>
    Private ReadOnly _Agente As Interfaces.IAgent
    ''' <summary>
    ''' Name of the agent function invoked by SolicitudActualización.
    ''' </summary>
    Private ReadOnly _CanIUpdate As String = "CanIUpdate"
    Private ReadOnly _ComportamientoLicencias As New ComportamientoLicencias
    Private Delegate Sub GestordeIResponses()
    ''' <summary>
    ''' Maps each response code to exactly one handler; Add throws on a duplicate code, so each code
    ''' can be registered only once.
    ''' </summary>
    Private ReadOnly _Acciones As New Dictionary(Of Interfaces.EnumResponseCode, GestordeIResponses)


#Region "Constructor"

    ''' <summary>
    ''' Se instancia ControlLicencias para el agente de Actualización
    ''' </summary>
    Friend Sub New()
        _VersionId = 96
        _MayorVersion = 6
        _ModeId = 2
        _ProductName = "DigiIdentidad"


        ' Filled before the agent exists so that every response can be dispatched as soon as
        ' requests are possible.
        llenarDiccionarioConGestores()
        _Agente = New Main.Agent

    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    '''Devuelve si existe una actualización posible, recibido el código de version
    ''' </summary>
    ''' <returns>True: hay una version posterior Falso: en servidor existe una versión que no supera a la del sistema</returns>
    Friend Function SolicitudActualización() As Boolean
        ' The array has four slots; three carry product name, major version and mode as strings.
        Dim ParamSnd(3) As String
        ParamSnd(0) = _ProductName
        ParamSnd(1) = _MayorVersion.ToString
        ParamSnd(2) = _ModeId.ToString
        Dim Respuesta As Interfaces.IResponse = _Agente.InvokeFunction(_CanIUpdate, ParamSnd)
        ' Runs the handler for the response code before returning, so any state it sets is in
        ' place when the caller reads it.
        ProcesarRespuesta(Respuesta)
        ' Relies on the implicit conversion of Response to Boolean.
        Return Respuesta.Response
    End Function

    Private Sub ProcesarRespuesta(respuesta As Interfaces.IResponse)
        ' A response code not registered in _Acciones makes Item throw KeyNotFoundException.
        _Acciones.Item(respuesta.Code).Invoke()
    End Sub

    Private Sub llenarDiccionarioConGestores()
        'Diccionarios de Gestores de Código
        _Acciones.Add(Interfaces.EnumResponseCode.AgentNotFound, AddressOf _ComportamientoLicencias.AgentNotFound)
        _Acciones.Add(Interfaces.EnumResponseCode.CancelledByUser, AddressOf _ComportamientoLicencias.CancelledByUser)
        _Acciones.Add(Interfaces.EnumResponseCode.IOFail, AddressOf _ComportamientoLicencias.IOFail)
        _Acciones.Add(Interfaces.EnumResponseCode.NothingValue, AddressOf _ComportamientoLicencias.NothingValue)
        _Acciones.Add(Interfaces.EnumResponseCode.NotImplementedRequest, AddressOf _ComportamientoLicencias.NotImplementedRequest)
        _Acciones.Add(Interfaces.EnumResponseCode.OperationGranted, AddressOf _ComportamientoLicencias.OperationGranted)
        _Acciones.Add(Interfaces.EnumResponseCode.PreactivatedKeyRejected, AddressOf _ComportamientoLicencias.PreactivatedKeyRejected)
        _Acciones.Add(Interfaces.EnumResponseCode.ProblemSerializingLicenseFile, AddressOf _ComportamientoLicencias.ProblemSerializingLicenseFile)
        _Acciones.Add(Interfaces.EnumResponseCode.ThisFileIsNotForMe, AddressOf _ComportamientoLicencias.ThisFileIsNotForMe)
        _Acciones.Add(Interfaces.EnumResponseCode.Unauthorized, AddressOf _ComportamientoLicencias.Unauthorized)
        _Acciones.Add(Interfaces.EnumResponseCode.UnauthorizedAccess, AddressOf _ComportamientoLicencias.UnauthorizedAccess)
        _Acciones.Add(Interfaces.EnumResponseCode.WebOperations, AddressOf _ComportamientoLicencias.WebOperations)
        _Acciones.Add(Interfaces.EnumResponseCode.WebserviceTimeOut, AddressOf _ComportamientoLicencias.WebserviceTimeOut)

    End Sub


#End Region

End Class
