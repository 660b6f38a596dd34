' Asks the external license agent whether the product may run and stores the verdict in the shared
' EstadoLicencia module. SolicitudEjecución sends a CanIRun request, shows a notice for a freshly
' activated demo, and passes the response to ProcesarRespuesta. ProcesarRespuesta dispatches the
' response through a dictionary of ComportamientoLicencias handlers, may retry up to a limit, and
' on success loads license data and queries server information. ChequearPermiso is a lighter
' HaveIRight check that only records a grant. Both methods return early once
' EstadoLicencia.PermisoEjecutar is true.
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces
Imports System.DateTime
Imports System.IO

Public Class ControlLicencias

    ''' <summary>
    ''' Fixes the version, mode and product values sent in every request and registers the handlers
    ''' before the agent is created; the handlers are bound to the _ComportamientoLicencias instance
    ''' made by its field initializer, which runs before this body.
    ''' </summary>
    Friend Sub New()
        _VersionId = 96
        _MayorVersion = 6
        _ModeId = 2
        _ProductName = "DigiIdentidad"
        llenarDiccionarioConGestores()
        _Agente = New Lorvivex.LicenseManagementSystem.ZaldaRen.Main.Agent()
    End Sub

    ''' <summary>
    ''' Sends the product name and major version to HaveIRight. Only a granted answer updates
    ''' EstadoLicencia, with Intentos set to 0; any other code leaves the state unchanged and skips
    ''' the handler dictionary, and the agent's Response is returned either way.
    ''' </summary>
    Public Function ChequearPermiso() As Boolean

        If EstadoLicencia.PermisoEjecutar Then
            Return True
        End If

        Dim Request(1) As String
        Request(0) = _ProductName
        Request(1) = _MayorVersion.ToString


        Dim Respuesta As IResponse
        Respuesta = _Agente.InvokeFunction(_HaveIRight, Request)


        If Respuesta.Code = EnumResponseCode.OperationGranted Then
            EstadoLicencia.DeboReintentar = False
            EstadoLicencia.CodigoParaIntegrador = EResultado.Correcto
            EstadoLicencia.EsDemo = VerSiEsDemo(Respuesta)
            EstadoLicencia.FechaCaducidad = Respuesta.ExpireDate
            EstadoLicencia.PermisoEjecutar = True
            EstadoLicencia.TextoParaIntegrador = "Ok"
            EstadoLicencia.Intentos = 0
        End If

        Return Respuesta.Response
    End Function

    Friend Function SolicitudEjecución() As Boolean

        ' No tiene sentido preguntar por permisos ya comprobados en la misma ejecución
        If EstadoLicencia.PermisoEjecutar Then
            Return True
        End If

        Dim Respuesta As IResponse

        ' The three arguments are the version id, the major version and the mode, in that order.
        Dim Request(2) As String

        Request(0) = _VersionId.ToString
        Request(1) = _MayorVersion.ToString
        Request(2) = _ModeId.ToString

        Try
            Respuesta = Me._Agente.InvokeFunction(Me._CanIRun, Request)

            ' A demo counts as just activated when the license file was written this minute or the
            ' previous one. Example: an expiry ten days after today gives DiasQueQuedanDeDemo =
            ' 10, and the message names the day after expiry as the first day without service.
            If VerSiEsDemo(Respuesta) AndAlso ArchivoLicenciasModificadoAhora() Then
                Dim FechaFinDemo As Date = Parse(Respuesta.ExpireDate)
                Dim DiasQueQuedanDeDemo As Integer = FechaFinDemo.Subtract(Date.Today).Days
                MsgBox("HA ACTIVADO UNA DEMO, tiene " & DiasQueQuedanDeDemo & " días para convertir su licencia en definiva, en otro caso el día " & FechaFinDemo.Date.AddDays(1) & " DigiIdentidad DEJARÁ DE FUNCIONAR", MsgBoxStyle.Information, "HA ACTIVADO UNA DEMO")
            End If

        Catch EndpointNotFoundException As System.ServiceModel.EndpointNotFoundException

            ' Only an unreachable endpoint is caught: the state becomes a non-retryable license
            ' problem and ProcesarRespuesta is skipped. Other exceptions from the agent reach the
            ' caller.
            MsgBox("No se ha podido conectar con el servidor para validar su licencia." & Environment.NewLine & _
            "Asegurese de que cuenta con una conexión a Internet y reintente en unos minutos")

            EstadoLicencia.PermisoEjecutar = False
            EstadoLicencia.TextoParaIntegrador += "Se necesita conexión a internet para validar su licencia"
            EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
            EstadoLicencia.DeboReintentar = False
            EstadoLicencia.Intentos = 1

            Return False
        End Try

        ProcesarRespuesta(Respuesta)
        Return Respuesta.Response

    End Function

    ''' <summary>
    ''' True when the last write is on today's date, in the current hour, and its minute equals the
    ''' current minute or the one before. Example: written at 10:41 and checked at 10:42 gives True;
    ''' checked at 10:43 gives False.
    ''' </summary>
    Private Function ArchivoLicenciasModificadoAhora() As Boolean
        Dim FechaEscritura As Date = File.GetLastWriteTime(rutaArchivoLicencias)

        If FechaEscritura.Date = Now.Date Then
            If FechaEscritura.Hour = Now.Hour Then
                If FechaEscritura.Minute = Now.Minute OrElse FechaEscritura.Minute + 1 = Now.Minute Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

#Region "private"
    ''' <summary>
    ''' Shared signature of the ComportamientoLicencias handlers, so each response code maps to a
    ''' parameterless Sub.
    ''' </summary>
    Private Delegate Sub GestordeIResponses()

    ''' <summary>
    ''' Agente que invoca las funciones del ("ObmezaLicenseManager.exe")
    ''' </summary>
    Private ReadOnly _Agente As IAgent

    Private ReadOnly _ProductName As String

    Private ReadOnly _VersionId As Integer

    Private ReadOnly _MayorVersion As Integer

    Private ReadOnly _ModeId As Integer

    Private ReadOnly _CanIRun As String = "CanIRun"

    Private ReadOnly _HaveIRight As String = "HaveIRight"

    Private ReadOnly _GetServerInformation As String = "GetServerInformation"

    Private ReadOnly _ComportamientoLicencias As New ComportamientoLicencias()

    Private ReadOnly _Acciones As New Dictionary(Of EnumResponseCode, GestordeIResponses)

    Private rutaArchivoLicencias As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Lorvivex\Licenses\obmezaLicenseFile.bin")

    Private Sub ProcesarRespuesta(ByVal respuesta As Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces.IResponse)

        ' A code with no entry in _Acciones makes the indexer throw KeyNotFoundException, so every
        ' code that can arrive here has to be registered in llenarDiccionarioConGestores.
        _Acciones(respuesta.Code)()

        ' The recursion is bounded by Intentos: from 1 each retry adds one until 3, so at most
        ' three CanIRun requests are made. When the nested call returns, this call goes on with
        ' its own earlier response.
        If EstadoLicencia.DeboReintentar Then
            If EstadoLicencia.Intentos < 3 Then
                EstadoLicencia.Intentos = EstadoLicencia.Intentos + 1

                MsgBox("Parece que su clave preactivada o su combinación de Usuario/Password es erronea." & Environment.NewLine & _
                       "Por favor intentelo de nuevo.")

                SolicitudEjecución()
            End If
        End If

        If respuesta.Response Then
            EstadoLicencia.FechaCaducidad = respuesta.ExpireDate
            EstadoLicencia.EsDemo = verSiEsDemo(respuesta)
            EstadoLicencia.EsIntegrador = VerSiEsIntegrador(respuesta)
            EstadoLicencia.EsClienteFinal = VerSiEsClienteFInal(respuesta)


            Dim valor() As String

            ' Only pairs of exactly two non-empty strings are kept, both uppercased, which is the
            ' form the LicenciaAdmite properties look up; Add throws if a key is already present.
            For Contador As Integer = 0 To respuesta.DataValuesCount - 1
                valor = respuesta.GetDataValue(Contador)

                If valor.Length = 2 AndAlso Not String.IsNullOrEmpty(valor(0)) AndAlso Not String.IsNullOrEmpty(valor(1)) Then
                    EstadoLicencia.InformacionAdicional.Add(valor(0).ToUpper, valor(1).ToUpper)
                End If
            Next

            ' Los clientes integradores no necesitan comprobaciones sobre el Servidor
            If Not (EstadoLicencia.EsIntegrador Or EstadoLicencia.LicenciaAdmiteServidor) Then

                Dim response As Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces.IResponse
                ' The agent is asked without arguments; an older agent answers
                ' NotImplementedRequest, which gets the outdated-agent message directly instead of
                ' going through _Acciones.
                response = _Agente.InvokeFunction(_GetServerInformation, Nothing)

                If response.Code = EnumResponseCode.NotImplementedRequest Then
                    _ComportamientoLicencias.NecesitaUnAgenteMasActualizado()
                End If

                For Contador As Integer = 0 To response.DataValuesCount - 1
                    valor = response.GetDataValue(Contador)

                    If valor.Length = 2 AndAlso Not String.IsNullOrEmpty(valor(0)) AndAlso Not String.IsNullOrEmpty(valor(1)) Then
                        EstadoLicencia.informacionServidor.Add(valor(0).ToUpper, valor(1).ToUpper)
                    End If
                Next

                ' Either handler here only rewrites EstadoLicencia; respuesta.Response, which
                ' SolicitudEjecución returns, is left as it was.
                If EstadoLicencia.informacionServidor.ContainsKey("ATTENTIONREQUIRED") AndAlso EstadoLicencia.informacionServidor("ATTENTIONREQUIRED").ToUpper() = "TRUE" Then
                    _ComportamientoLicencias.NecesitaUnaVersionServidor()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Registers thirteen codes; NecesitaUnAgenteMasActualizado and NecesitaUnaVersionServidor are
    ''' not in the dictionary and are called directly by ProcesarRespuesta.
    ''' </summary>
    Private Sub llenarDiccionarioConGestores()

        _Acciones.Add(EnumResponseCode.AgentNotFound, AddressOf _ComportamientoLicencias.AgentNotFound)

        _Acciones.Add(EnumResponseCode.CancelledByUser, AddressOf _ComportamientoLicencias.CancelledByUser)

        _Acciones.Add(EnumResponseCode.IOFail, AddressOf _ComportamientoLicencias.IOFail)

        _Acciones.Add(EnumResponseCode.[Nothing], AddressOf _ComportamientoLicencias.NothingValue)

        _Acciones.Add(EnumResponseCode.NotImplementedRequest, AddressOf _ComportamientoLicencias.NotImplementedRequest)

        _Acciones.Add(EnumResponseCode.OperationGranted, AddressOf _ComportamientoLicencias.OperationGranted)

        _Acciones.Add(EnumResponseCode.PreactivatedKeyRejected, AddressOf _ComportamientoLicencias.PreactivatedKeyRejected)

        _Acciones.Add(EnumResponseCode.ProblemSerializingLicenseFile, AddressOf _ComportamientoLicencias.ProblemSerializingLicenseFile)

        _Acciones.Add(EnumResponseCode.ThisFileIsNotForMe, AddressOf _ComportamientoLicencias.ThisFileIsNotForMe)

        _Acciones.Add(EnumResponseCode.Unauthorized, AddressOf _ComportamientoLicencias.Unauthorized)

        _Acciones.Add(EnumResponseCode.UnauthorizedAccess, AddressOf _ComportamientoLicencias.UnauthorizedAccess)

        _Acciones.Add(EnumResponseCode.WebOperations, AddressOf _ComportamientoLicencias.WebOperations)

        _Acciones.Add(EnumResponseCode.WebserviceTimeOut, AddressOf _ComportamientoLicencias.WebserviceTimeOut)
    End Sub

    ''' <summary>
    ''' Dice si la licencia activa es de tipo DEMO o no
    ''' </summary>
    ''' <returns>Verdadero si es DEMO y fallso en otro caso</returns>
    Private Function verSiEsDemo(ByVal respuesta As IResponse) As Boolean
        ' FinalDemo also counts as a final-client license and SecondaryOwnerDemo as an integrator
        ' license, so a demo flag can be set together with either one.
        Return (respuesta.LicenseType = EnumlicenseType.FinalDemo) OrElse _
                (respuesta.LicenseType = EnumlicenseType.ProductDemo) OrElse _
                (respuesta.LicenseType = EnumlicenseType.SecondaryOwnerDemo)
    End Function


    ''' <summary>
    ''' An integrator license skips the server-information check in ProcesarRespuesta.
    ''' </summary>
    Private Function VerSiEsIntegrador(ByVal Respuesta As IResponse) As Boolean

        Return Respuesta.LicenseType = EnumlicenseType.SecondaryOwnerDemo OrElse _
            Respuesta.LicenseType = EnumlicenseType.SecondaryOwner

    End Function

    Private Function VerSiEsClienteFInal(ByVal Respuesta As IResponse) As Boolean

        Return Respuesta.LicenseType = EnumlicenseType.FinalDemo OrElse _
           Respuesta.LicenseType = EnumlicenseType.Final

    End Function
#End Region

End Class
