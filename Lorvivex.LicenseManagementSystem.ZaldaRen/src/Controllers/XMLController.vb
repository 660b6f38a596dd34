Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports System.IO
Imports System.Xml
Imports Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts
Imports System.Runtime.InteropServices

Imports System.Data
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces
Imports Lorvivex.LicenseManagementSystem.Misc
Imports Lorvivex.LicenseManagementSystem.Misc.Main
Imports System.IO.IsolatedStorage
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Main
Imports System.Xml.Serialization
Imports Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Main
Imports Microsoft.Practices.Unity
Namespace Controllers


    ''' <summary>
    ''' Decides whether a product may run on this computer. It loads the newest local license file
    ''' and, when that file is missing, belongs to another computer or grants nothing, it downloads
    ''' a fresh one through the web services controller. As a last resort it asks the user through
    ''' dialogs and sends a license request. Results are always wrapped in IResponse objects built
    ''' by ResponseStore. ComVisible(False) keeps the class out of COM.
    ''' </summary>
    <ComVisible(False)>
    Public Class XMLController
        Implements IXMLController

#Region "Private Parameters"
        ''' <summary>
        ''' Web-service gateway for downloading license files, logging in, sending requests,
        ''' starting backward compatibility and changing a computer's unique ID; it is resolved once
        ''' and kept for the controller's lifetime.
        ''' </summary>
        Private ReadOnly _WsController As IWebServicesController
        ''' <summary>
        ''' Used only by GiveMeMyIdComputer; CheckIdUniqueChangeWithIdH declares a local of the same
        ''' name that hides this field inside that method.
        ''' </summary>
        Private ReadOnly _InfoExtractor As Lorvivex.LicenseManagementSystem.Misc.ISysInfoExtractor
        ''' <summary>
        ''' Most recently loaded license file, shared by every operation; most public methods reload
        ''' it before reading it, so a stale value from an earlier call is rarely relied on. It
        ''' stays Nothing until the first load.
        ''' </summary>
        Private _LicenseFile As ILicenseFile
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Both IoC containers must already have their registrations, or Resolve fails here when
        ''' the controller is built.
        ''' </summary>
        Sub New()
            _WsController = AgentIoC.Container.Resolve(Of IWebServicesController)()
            _InfoExtractor = MiscIoC.Container.Resolve(Of ISysInfoExtractor)()
            _LicenseFile = Nothing
        End Sub
#End Region

#Region "Public Operations"

        ''' <summary>
        ''' Runs in this order: load the local file or download one, check that the file's unique ID
        ''' matches this computer (with IdH migration when it does not), check execution rights,
        ''' retry once with a fresh download, and finally fall back to ClientCase. hadToBeDownloaded
        ''' records whether the current file came straight from the server in this call, which skips
        ''' both the ID check and the second download.
        ''' </summary>
        Public Function CanRunProgram(ProductName As String, versionId As Integer, MayorVersion As Integer, IdProductMode As Integer) As IResponse Implements IXMLController.CanRunProgram
            LogToFile("XML Controller -> CanRunProgram")
            ' Only used by the catch blocks, which replace it with a ResponseStore result anyway.
            Dim response As IResponse = AgentIoC.Container.Resolve(Of ZaldaRen.Interfaces.IResponse)()
            Dim hadToBeDownloaded As Boolean = False

            ' Only the five exception types caught below become response codes; any other
            ' exception, for example a FormatException from ClientCase parsing the agent ID,
            ' reaches the caller.
            Try
                If (Me.ExistsLicenseFile()) Then
                    LogToFile("XML Controller -> CanRunProgram -> Se ha detectado que existe un archivo de licencias")
                    LogToFile("XML Controller -> CanRunProgram -> Se va a intentar desencriptar el fichero encontrao")
                    '1. Check if the License File exists 
                    '1.a. If it's so, decrypt the license file
                    _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                    LogToFile("XML Controller -> CanRunProgram -> Se ha desencriptado el fichero encontrado")
                Else


                    LogToFile("XML Controller -> CanRunProgram -> Se ha detectado que NO existe un archivo de licencias")
                    '1.b. If not, let's try to download it.
                    LogToFile("XML Controller -> CanRunProgram -> Se va a intentar descargar el fichero para este equipo")
                    ' When the download fails there is no license to read at all, so the
                    ' interactive ClientCase flow decides the outcome at once.
                    If Not _WsController.TryDownloadLicenseFile() Then
                        LogToFile("XML Controller -> CanRunProgram -> No se ha podido descargar un fichero para este equipo, preguntamos al usuario qué quiere")
                        Return Me.ClientCase(ProductName, versionId, MayorVersion, IdProductMode)
                    Else
                        LogToFile("XML Controller -> CanRunProgram -> Se ha descargado fichero para este equipo")
                        LogToFile("XML Controller -> CanRunProgram -> Se va a intentar desencriptar el fichero para este equipo 2")
                        ' A file just downloaded for this computer is trusted to match its unique
                        ' ID, so hadToBeDownloaded makes the ID check below skip it. The IdH
                        ' history is then saved so later hardware changes can be matched against
                        ' it.
                        _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                        hadToBeDownloaded = True
                        LogToFile("XML Controller -> CanRunProgram -> Se va a proceder a guardar los datos del ID Único y sus parámetros")
                        AgentConfig.Instance.SaveIdUniqueHistory()
                    End If

                End If

                'Check we have the correct License File
                If Not hadToBeDownloaded AndAlso Not _LicenseFile.CheckIdUnique(AgentConfig.Instance.IdUniqueComputer) Then
                    ' The local file's unique ID differs from this computer's. A demo grant in
                    ' that file is never migrated; other grants may be moved through the IdH
                    ' history.
                    LogToFile("XML Controller -> CanRunProgram -> El archivo de licencias parece que es para otro PC")
                    'Miramos de comprobar que hay una licencia DEMO.
                    Dim resp = _LicenseFile.CheckForExecuteVersion(ProductName, MayorVersion, IdProductMode)

                    ' The demo test only happens when the foreign file still grants this product;
                    ' a null result skips straight to the IdH check.
                    If Not IsNothing(resp) AndAlso IsDemo(resp) Then
                        LogToFile("XML Controller -> CanRunProgram -> La licencia es Demo. No se buscará IdH compatible con el equipo")
                        Return ResponseStore.CreateIResponse(EnumResponseCode.LicenseFileNoForThisPC, "This File is not for me")
                    End If

                    LogToFile("XML Controller -> CanRunProgram -> Intentando verificar si el equipo ha cambiado algún parámetro para el cálculo de ID Única")
                    ' CheckIdUniqueChangeWithIdH returns Nothing when it found a matching history
                    ' entry and asked the server to move the license; any other value is a
                    ' ready-made failure response passed back unchanged.
                    Dim respC = Me.CheckIdUniqueChangeWithIdH()

                    If Not IsNothing(respC) Then
                        LogToFile("XML Controller -> CanRunProgram -> No se ha podido encontrar un IdH compatible con el equipo")
                        Return respC
                    End If
                    LogToFile("XML Controller -> CanRunProgram -> Se ha encontrado un IdH compatible con el equipo")
                    'Cargamos el nuevo archivo de licencias.
                    _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                    ' The history is saved again after the reload, so it now records the
                    ' parameters that produced the computer's new ID.
                    LogToFile("XML Controller -> CanRunProgram -> Se va a proceder a guardar los datos del ID Único y sus parámetros")
                    AgentConfig.Instance.SaveIdUniqueHistory()
                End If

                'Check we have the permission to run the program
                LogToFile("XML Controller -> CanRunProgram -> Comprobando si tiene permisos")
                ' CheckForExecuteVersion returns Nothing when the file holds no usable right for
                ' this product, major version and mode.
                Dim result = _LicenseFile.CheckForExecuteVersion(ProductName, MayorVersion, IdProductMode)

                If Not IsNothing(result) Then
                    ' History is only written when no IdH file exists, so an existing history is
                    ' not overwritten on every grant.
                    If Not ExistsIdHFile() Then
                        LogToFile("XML Controller -> CanRunProgram -> Se va a proceder a guardar los datos del ID Único y sus parámetros")
                        AgentConfig.Instance.SaveIdUniqueHistory()
                    End If
                    LogToFile("XML Controller -> CanRunProgram -> Operación Concedida")
                    Return ResponseStore.CreateIResponseGranted(result)
                Else
                    ' The retry is allowed only once per call; a file that was just downloaded
                    ' would gain nothing from a second download.
                    If Not hadToBeDownloaded Then
                        LogToFile("XML Controller -> CanRunProgram -> Se va a intentar descargar el fichero para este equipo 3")
                        'No hay licencias, pero quizá podemos descargarnos un archivo actualizado.
                        Dim HaveIDownloadedAnewOne = _WsController.TryDownloadLicenseFile()
                        ' The load runs even when the download failed. It then reads whatever file
                        ' is on disk, or throws SerializationLicenseFileProblemException if none
                        ' can be decrypted; the catch below turns that into
                        ' FileSerializationProblem.
                        _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                        hadToBeDownloaded = True
                        If HaveIDownloadedAnewOne Then
                            LogToFile("XML Controller -> CanRunProgram -> Se va a proceder a guardar los datos del ID Único y sus parámetros")
                            AgentConfig.Instance.SaveIdUniqueHistory()
                        End If

                        'Miramos si existe permiso sobre el archivo que hemos descargado
                        LogToFile("XML Controller -> CanRunProgram -> Comprobando si el fichero da acceso al programa")
                        result = _LicenseFile.CheckForExecuteVersion(ProductName, MayorVersion, IdProductMode)

                        If Not IsNothing(result) Then
                            LogToFile("XML Controller -> CanRunProgram -> Operación aceptada")
                            Return ResponseStore.CreateIResponseGranted(result)
                        End If
                    End If

                End If

                'No permits recognized -> Client Case 
                LogToFile("XML Controller -> CanRunProgram -> pasamos a ClientCase")
                ' Reached when neither the current file nor the retried download grants the
                ' product.
                Return ClientCase(ProductName, versionId, MayorVersion, IdProductMode)

            Catch ex As IOException
                ' Each catch maps one failure kind to a response code and passes along the
                ' exception message.
                LogToFile("XML Controller -> CanRunProgram -> Error grabando en disco")
                response = ResponseStore.CreateIResponse(EnumResponseCode.ErrorWriting, ex.Message)
                Return response
            Catch ex As UnauthorizedAccessException
                LogToFile("XML Controller -> CanRunProgram -> No tiene permiso")
                response = ResponseStore.CreateIResponse(EnumResponseCode.AccessDenied, ex.Message)
                Return response

            Catch ex As TimeoutException
                LogToFile("XML Controller -> CanRunProgram -> Webservice Timeout")
                response = ResponseStore.CreateIResponse(EnumResponseCode.WSNOK, ex.Message)
                Return response

            Catch ex As VersionNotFoundException
                LogToFile("XML Controller -> CanRunProgram -> Versión no encontrada")
                response = ResponseStore.CreateIResponse(EnumResponseCode.VersionNotFound, ex.Message)
                Return response

            Catch ex As Misc.Main.SerializationLicenseFileProblemException
                LogToFile("XML Controller -> CanRunProgram -> Problema de Serialización")
                response = ResponseStore.CreateIResponse(EnumResponseCode.FileSerializationProblem, ex.Message)
                Return response

            End Try

        End Function

        ''' <summary>
        ''' Both branches end by calling CanRunProgram. The only difference is that, when HaveIRight
        ''' reports no local license file or no right, the server is first asked to start the
        ''' compatibility process with the version, mode and extra data.
        ''' </summary>
        Public Function CanIRunBackwardCompatibility(ProductName As String, VersionId As Integer, MayorVersion As Integer, ModeId As Integer, ExtraData As String) As IResponse Implements ZaldaRen.Interfaces.IXMLController.CanIRunBackwardCompatibility
            LogToFile("XMLController -> CanIRunBackwardCompatibility")
            Dim resp = Me.HaveIRight(ProductName, MayorVersion)
            Dim response As Interfaces.IResponse

            ' LicenseFileNoForThisPC, and any other code, is treated as not needing the
            ' compatibility process.
            If resp.Code = EnumResponseCode.LicenseFileNotFound Or resp.Code = EnumResponseCode.NoRighstForExecuteThisProgram Then
                'Es necesario hacer la Backward compatibility.
                LogToFile("XMLController -> CanIRunBackwardCompatibility -> StartCompatibilityProcess")
                Dim rs = _WsController.StartCompatibilityProcess(VersionId, ModeId, ExtraData)
                ' The result of the compatibility process is only logged; the final answer always
                ' comes from CanRunProgram.
                LogToFile("XMLController -> CanIRunBackwardCompatibility -> StartCompatibilityProcess -> Result: " & rs)
                response = Me.CanRunProgram(ProductName, VersionId, MayorVersion, ModeId)
            Else
                'No es necesario.
                LogToFile("XMLController -> CanIRunBackwardCompatibility -> No need of BWCompatibility 'cos have rights")
                response = Me.CanRunProgram(ProductName, VersionId, MayorVersion, ModeId)
            End If
            Return response
        End Function


        ''' <summary>
        ''' Sólo puede inicializar sin UI si existe un archivo de licencias válido, si no, no debería llamarse a este método.
        ''' </summary>
        ''' <param name="ProductName"></param>
        ''' <param name="VersionId"></param>
        ''' <param name="MayorVersion"></param>
        ''' <returns>IResponse</returns>
        Public Function CanIRunWithoutUI(ProductName As String, VersionId As Integer, MayorVersion As Integer, ModeID As Integer, UserName As String, Password As String) As IResponse Implements ZaldaRen.Interfaces.IXMLController.CanIRunWithoutUI
            ' Never shows a dialog. It first tries the local or downloaded file through
            ' CanIAlreadyRun, then logs in with the given credentials, sends an automatic request,
            ' downloads the resulting file and checks it once more.
            LogToFile("XML Controller -> CanIRunWithoutUI( " & ProductName & ")")
            Dim response As IResponse = AgentIoC.Container.Resolve(Of ZaldaRen.Interfaces.IResponse)()
            Dim responseCheckExecute As LicenseCheckExecuteVersionInfo

            'Comprobamos si tiene acceso 
            responseCheckExecute = Me.CanIAlreadyRun(ProductName, VersionId, MayorVersion, ModeID)
            If Not IsNothing(responseCheckExecute) Then
                ' A grant from the existing or freshly downloaded file ends the call before any
                ' login is tried.
                Return ResponseStore.CreateIResponseGranted(responseCheckExecute)
            End If

            'Hacemos el login.
            If Not _WsController.LoginClient(UserName, Password) Then
                ' Without a successful login no request is sent.
                Return ResponseStore.CreateIResponse(EnumResponseCode.LoginFailed, "Login Failed")
            End If

            'Hacemos la petición.
            Me.MakeRequestUsernameAndPassword(ProductName, VersionId, MayorVersion, ModeID, UserName, Password)
            ' Whether the request was accepted is judged only by whether a license file can then
            ' be downloaded.
            If Not _WsController.TryDownloadLicenseFile() Then
                Return ResponseStore.CreateIResponse(EnumResponseCode.NoRighstForExecuteThisProgram, "No dispone de permisos de ejecución")
            End If
            ' The history is saved before loading, so it records the parameters in effect when
            ' this file was obtained.
            AgentConfig.Instance.SaveIdUniqueHistory()
            _LicenseFile = Me.TryLoadAndDecryptLicenseFile()

            If IsNothing(_LicenseFile) Then
                Return ResponseStore.CreateIResponse(EnumResponseCode.NoRighstForExecuteThisProgram, "No dispone de permisos de ejecución")
            End If

            ' A downloaded file may still not cover this product, version and mode, which ends in
            ' the same refusal as a failed download.
            responseCheckExecute = _LicenseFile.CheckForExecuteVersion(ProductName, MayorVersion, ModeID)
            If Not IsNothing(responseCheckExecute) Then
                Return ResponseStore.CreateIResponseGranted(responseCheckExecute)
            End If

            Return ResponseStore.CreateIResponse(EnumResponseCode.NoRighstForExecuteThisProgram, "No dispone de permisos de ejecución")
        End Function

        ''' <summary>
        ''' Shows the user the possible reasons for the refusal, opens InternetApplicationPath with
        ''' Process.Start (the shell's default handler for that path), and returns a refusal code
        ''' without waiting for the user.
        ''' </summary>
        Private Function LetTheUIManageTheCase(versionId As Integer, MayorVersion As Integer, IdProductMode As Integer) As IResponse
            LogToFile("XML Controller -> LetTheUIManageTheCase -> Se deriva al usuario a la interfaz web")
            MessageBox.Show("No se ha podido determinar el estado de su licencia." & Environment.NewLine &
                                "Esto puede deberse a una de las siguientes razones:" & Environment.NewLine & Environment.NewLine &
                                 "- No tiene licencias contratadas para el producto seleccionado." & Environment.NewLine &
                                 "- Todas las licencias que tiene contratadas ya están en uso." & Environment.NewLine &
                                "- Anteriormente ya se le concedió una licencia de este producto a este equipo, no necesariamente de tipo DEMO." & Environment.NewLine &
                                "- Su licencia ha caducado." & Environment.NewLine & Environment.NewLine &
                                "Será redireccionado a una web desde la que podrá administrar sus licencias." & Environment.NewLine &
                                "Reinicie el programa una vez realizados los cambios pertinentes.", "Licencias")
            Process.Start(AgentConfig.Instance.InternetApplicationPath)
            Return ResponseStore.CreateIResponse(EnumResponseCode.NoRightAndNoMoreLicensesAvailableNotAllowedFreeDemo, String.Empty)
        End Function

        ''' <summary>
        ''' Interactive fallback: a client dialog collects credentials, an auth key or a demo
        ''' choice. An optional second dialog collects untrusted-client data, and an optional login
        ''' stores the credentials. A request is then sent; on acceptance the new file is downloaded
        ''' and checked, and on denial the auth-key case returns the server's reasons while the
        ''' other case hands over to the web interface.
        ''' </summary>
        Private Function ClientCase(ProductName As String, versionId As Integer, MayorVersion As Integer, IdProductMode As Integer) As IResponse
            LogToFile("XML Controller -> ClientCase")

            '1. Gets the User Data.
            Dim UserData As POCOUntrustedclients = Nothing
            Dim respCheck As LicenseCheckExecuteVersionInfo

            ' The dialog is created with the product name; every value read from it below is taken
            ' before it is disposed.
            Dim ClientForm As frmClient = New frmClient(ProductName)

            If ClientForm.ShowDialog() <> DialogResult.OK Then
                LogToFile("XML Controller -> ClientCase -> Cancelado por el usuario")
                ' Closing the dialog with anything but OK cancels the whole flow.
                Return ResponseStore.CreateIResponse(EnumResponseCode.UserCanceledTheOperation, String.Empty)
            End If

            'Hacemos la petición.
            LogToFile("XML Controller -> ClientCase -> Se procede a hacer una petición")
            Dim haveAnAuthKey As Boolean
            ' The request carries the dialog's answers plus this computer's name, current user,
            ' agent ID and unique ID, so the server can bind a granted license to this computer.
            Dim reqInfo As New RequestFromAgentInformation
            With reqInfo
                .AuthKey = ClientForm.AuthKey
                .ClientPassword = ClientForm.ClientPassword
                .ClientUsername = ClientForm.ClientUserName
                .ComputerName = AgentConfig.Instance.ComputerName
                .ComputerUserName = AgentConfig.Instance.ComputerCurrentUserName
                .DistributorPassword = String.Empty
                .DistributorUsername = String.Empty
                .IHaveAnAuthKey = ClientForm.HaveAnAuthKey
                ' IDAgent must parse as an integer; otherwise Integer.Parse throws
                ' FormatException, which the callers in this class do not catch.
                .IdAgent = Integer.Parse(AgentConfig.Instance.IDAgent)
                ' License type 0 and the distributor fields left empty mark this as a plain client
                ' request.
                .IdLicenseType = 0
                .IdMode = IdProductMode
                .IdUniqueComputer = AgentConfig.Instance.IdUniqueComputer
                .IdVersion = versionId
                ' True only when the user did not take the demo-only path and typed no auth key.
                ' For example, NotClientButWantADemo False with AuthKey empty gives True, while
                ' any non-empty AuthKey gives False.
                .ImAClient = (Not ClientForm.NotClientButWantADemo) And String.IsNullOrEmpty(ClientForm.AuthKey)
                .ImADistributor = False
                .TheLicenseIsForADistributor = False
                .AllowDemo = ClientForm.AllowDemo
            End With
            haveAnAuthKey = ClientForm.HaveAnAuthKey

            ' A pre-activated auth key needs the untrusted-client data form as well; cancelling
            ' that form cancels the request.
            If haveAnAuthKey Then
                'Ha introducido el AuthKey, pedimos los datos del usuario.
                LogToFile("XML Controller -> ClientCase -> Recolectando datos del usuario xq tiene clave preactivada")
                UserData = Me.RetrieveUnthrustedClientData

                If IsNothing(UserData) Then
                    Return ResponseStore.CreateIResponse(EnumResponseCode.UserCanceledTheOperation, String.Empty)
                End If

            End If

            ' Disposing is safe at this point because the request object already holds the form's
            ' values.
            ClientForm.Dispose()
            ' Login is only tried when both username and password were entered; a failed login
            ' stops the flow before any request is sent.
            If Not String.IsNullOrEmpty(reqInfo.ClientUsername) AndAlso Not String.IsNullOrEmpty(reqInfo.ClientPassword) Then
                If Not _WsController.LoginClient(reqInfo.ClientUsername, reqInfo.ClientPassword) Then
                    LogToFile("XML Controller -> ClientCase -> Login erróneo")
                    Return ResponseStore.CreateIResponse(EnumResponseCode.LoginFailed, "Login Failed")
                Else
                    'Guarda los datos del cliente.
                    LogToFile("XML Controller -> ClientCase -> Se va a proceder a guardar los datos de usuario")
                    ' The credentials are stored through AgentConfig only after the server
                    ' accepted them.
                    AgentConfig.Instance.SaveClientData(reqInfo.ClientUsername, reqInfo.ClientPassword)
                End If
            End If

            logRequest(reqInfo)
            ' UserData stays Nothing unless the auth-key path filled it.
            Dim responseToRequest As POCOResponseToRequest = _WsController.MakeAnAutomaticRequest(reqInfo, UserData)

            If responseToRequest.HasBeenAcepted Then
                LogToFile("XML Controller -> ClientCase -> Petición Aceptada")
                'Intentamos descargarnos el nuevo archivo y desencriptarlo.
                LogToFile("XML Controller -> ClientCase -> Se procede a descargar y desencriptar el nuevo archivo de licencias")
                ' The download result is ignored; the load that follows reads whatever license
                ' file is on disk.
                _WsController.TryDownloadLicenseFile()

                _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                LogToFile("XML Controller -> ClientCase -> Archivo descargado y desencriptado")
                LogToFile("XML Controller -> ClientCase -> Se va a proceder a guardar los datos del ID Único y sus parámetros")
                ' The history is saved after the load, so it matches the computer state that
                ' obtained the accepted request.
                AgentConfig.Instance.SaveIdUniqueHistory()
                'Miramos si existe permiso sobre el archivo que hemos descargado
                respCheck = _LicenseFile.CheckForExecuteVersion(ProductName, MayorVersion, IdProductMode)

                If Not IsNothing(respCheck) Then
                    LogToFile("XML Controller -> ClientCase -> Operación Aceptada")
                    Return ResponseStore.CreateIResponseGranted(respCheck)
                End If
            Else

                ' An auth-key request has no web fallback, so the server's short and long
                ' descriptions go back to the caller.
                If haveAnAuthKey Then
                    LogToFile("XML Controller -> ClientCase -> Operación con clave preactivada denegada")
                    'Damos por sentada la Petición
                    LogToFile("XML Controller -> ClientCase -> Razón " & responseToRequest.ShortDescription & " " & responseToRequest.LongDescription)
                    Return ResponseStore.CreateIResponse(EnumResponseCode.CouldNotGetAnAccepetedRequest, String.Empty, responseToRequest.ShortDescription, responseToRequest.LongDescription)
                Else
                    'Peticion denegada por razones formales o informales.
                    'Damos por sentado que la petición resultó bien y le indicamos al usuario que es lo que puede hacer.
                    'debería meterse una espera de la petición (Al menos una) para saber que protegido debe de estar.
                    LogToFile("XML Controller -> ClientCase -> Operación denegada, se deriva al usuario a la interfaz web")
                    LogToFile("XML Controller -> ClientCase -> Razón " & responseToRequest.ShortDescription & " " & responseToRequest.LongDescription)
                    ' Without an auth key the denial is explained in a message box and the user is
                    ' sent to the web interface.
                    Return LetTheUIManageTheCase(versionId, MayorVersion, IdProductMode)
                End If
            End If

        End Function

        ''' <summary>
        ''' Comprueba si se puede ejecutar la version indicada del agente indicado, chequeando si tiene acceso o existe una nueva versión.
        ''' </summary>
        ''' <param name="ProductName"></param>
        ''' <param name="MayorVersion"></param>
        ''' <returns>IResponse</returns>
        Public Function CanUpdateProgram(ProductName As String, MayorVersion As Integer, IdProductMode As Integer) As IResponse Implements ZaldaRen.Interfaces.IXMLController.CanUpdateProgram
            ' Follows the first steps of CanRunProgram, but checks update rights with
            ' ChekForUpdateVersion, which gives a Boolean. A unique-ID mismatch is refused at once
            ' with no IdH migration, and there is no ClientCase fallback.
            Dim response As IResponse = AgentIoC.Container.Resolve(Of ZaldaRen.Interfaces.IResponse)()
            Dim nextVersion As String = String.Empty
            Dim hadToBeDownloaded As Boolean = False

            Try

                '1. Check if the License File exists 
                '1.a. If it's so, decrypt the license file
                If Me.ExistsLicenseFile Then
                    ' Load errors surface as SerializationLicenseFileProblemException and are
                    ' mapped in the catch below.
                    _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                Else
                    '1.b. If not, let's try to download it.
                    _WsController.TryDownloadLicenseFile()
                    ' The download result is ignored; loading either finds a file or throws.
                    _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                    ' Prevents a second download below when the file was just fetched.
                    hadToBeDownloaded = True
                End If

                'Check we have the correct License File
                If Not _LicenseFile.CheckIdUnique(AgentConfig.Instance.IdUniqueComputer) Then
                    ' Unlike CanRunProgram, a downloaded file is checked against this computer's
                    ' unique ID as well.
                    response = ResponseStore.CreateIResponse(EnumResponseCode.LicenseFileNoForThisPC, "This File is not for me")
                    Return response
                End If

                'Check we have the permiso to run the program
                If _LicenseFile.ChekForUpdateVersion(ProductName, MayorVersion, IdProductMode) Then
                    ' Only a Granted code is returned; no expiry or mode information is attached.
                    response = ResponseStore.CreateIResponse(EnumResponseCode.Granted, String.Empty)
                    Return response
                Else
                    ' As in CanRunProgram, a single retry with a fresh download is allowed when
                    ' the existing local file grants no update.
                    If Not hadToBeDownloaded Then
                        'No hay licencias, pero quizá podemos descargarnos un archivo actualizado.
                        _WsController.TryDownloadLicenseFile()
                        _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                        hadToBeDownloaded = True
                        If _LicenseFile.ChekForUpdateVersion(ProductName, MayorVersion, IdProductMode) Then
                            response = ResponseStore.CreateIResponse(EnumResponseCode.Granted, String.Empty)
                            Return response
                        End If
                    End If
                End If

                ' Every path that finds no update right ends with this code and an empty message.
                response = ResponseStore.CreateIResponse(EnumResponseCode.LoginFailed, String.Empty)
                Return response

            Catch ex As IOException
                response = ResponseStore.CreateIResponse(EnumResponseCode.ErrorWriting, ex.Message)
                Return response
            Catch ex As UnauthorizedAccessException
                response = ResponseStore.CreateIResponse(EnumResponseCode.AccessDenied, ex.Message)
                Return response
            Catch ex As TimeoutException
                response = ResponseStore.CreateIResponse(EnumResponseCode.WSNOK, ex.Message)
                Return response

            Catch ex As VersionNotFoundException
                response = ResponseStore.CreateIResponse(EnumResponseCode.VersionNotFound, ex.Message)
                Return response

            Catch ex As Misc.Main.SerializationLicenseFileProblemException
                response = ResponseStore.CreateIResponse(EnumResponseCode.FileSerializationProblem, ex.Message)
                Return response

            Catch ex As ObjectNotFoundException
                ' ObjectNotFoundException, unlike in CanRunProgram, is caught and given the same
                ' code as a missing right.
                response = ResponseStore.CreateIResponse(EnumResponseCode.LoginFailed, String.Empty)
                Return response

            End Try
        End Function

        ''' <summary>
        ''' Always reports Granted and places this computer's unique ID, as computed by the info
        ''' extractor, in Message; it never reads or downloads a license file.
        ''' </summary>
        Public Function GiveMeMyIdComputer() As IResponse Implements ZaldaRen.Interfaces.IXMLController.GiveMeMyIdComputer
            Dim response As IResponse = AgentIoC.Container.Resolve(Of ZaldaRen.Interfaces.IResponse)()
            Dim ID As String = _InfoExtractor.IdUniqueComputer

            response.Response = True
            response.Code = EnumResponseCode.Granted
            ' No expiry applies to an ID query.
            response.ExpireDate = Nothing
            response.Message = ID
            response.Reason = "GiveMeMyIdComputer"
            Return response
        End Function


        ''' <summary>
        ''' Works purely offline: it reads the local license file without downloading and checks all
        ''' nodes of the product regardless of mode. The newest-expiring node sets the expiry, and
        ''' the highest product mode sets the reported license type and mode.
        ''' </summary>
        Public Function HaveIRight(ProductName As String, MayorVersion As Integer) As IResponse Implements ZaldaRen.Interfaces.IXMLController.HaveIRight
            LogToFile("XML Controller -> HaveIRight( " & ProductName & ")")
            ' With no file at any candidate path it answers LicenseFileNotFound, which
            ' CanIRunBackwardCompatibility takes as a sign that compatibility is needed.
            If Not Me.ExistsLicenseFile Then
                LogToFile("XML Controller -> HaveIRight -> LicenseFileNotFound")
                Return ResponseStore.CreateIResponse(EnumResponseCode.LicenseFileNotFound, String.Empty)
            End If

            ' Throws SerializationLicenseFileProblemException when files exist but none decrypts;
            ' this method does not catch it.
            _LicenseFile = Me.TryLoadAndDecryptLicenseFile()

            'Check we have the correct License File
            If Not _LicenseFile.CheckIdUnique(AgentConfig.Instance.IdUniqueComputer) Then
                LogToFile("XML Controller -> HaveIRight -> El archivo de licencias es para otro PC")
                Return ResponseStore.CreateIResponse(EnumResponseCode.LicenseFileNoForThisPC, "This File is not for me")
            End If


            ' A node matches when its program name equals ProductName ignoring case and
            ' surrounding spaces, its major version is equal, and it has no caducity date or one
            ' later than now. For example, "Foo " matches "foo", while a node whose date has
            ' passed is excluded.
            Dim Node = _LicenseFile.DataNodes.Where(Function(f As LicenseFileDataNode) f.ProgramName.ToUpper.Trim = ProductName.ToUpper().Trim AndAlso f.MayorVersion = MayorVersion AndAlso If(f.CaducityDate.HasValue, f.CaducityDate.Value > DateTime.Now, True))
            ' The Where query is lazy, so Count, OrderByDescending and Max each run it again, and
            ' each run compares against DateTime.Now.
            If Node.Count = 0 Then
                LogToFile("XML Controller -> HaveIRight -> No Tiene Permiso")
                Return ResponseStore.CreateIResponse(EnumResponseCode.NoRighstForExecuteThisProgram, "Not Rights for executing " & ProductName)
            Else
                Dim Response As IResponse = AgentIoC.Container.Resolve(Of IResponse)()
                Response.Code = ZaldaRen.Interfaces.EnumResponseCode.Granted
                Response.Response = True
                Response.Reason = "At least 1 License found"

                ' The node with the greatest ProductMode value supplies the license type and mode
                ' in the response.
                Dim LfInfo = Node.OrderByDescending(Function(f As LicenseFileDataNode) f.ProductMode).First()
                ' If that chosen node has no caducity date, the expiry is DateTime.MaxValue.
                ' Otherwise it is the latest date among all matching nodes, since Max skips nodes
                ' without a date; for example, a dated node with mode 2 and an undated node with
                ' mode 1 give the dated node's date.
                Dim MaxExpireDate = If(Not LfInfo.CaducityDate.HasValue, DateTime.MaxValue, Node.Max(Function(f As LicenseFileDataNode) f.CaducityDate).Value)
                Response.AdditionalData = ""
                ' ToString formats the date with the current culture.
                Response.ExpireDate = MaxExpireDate.ToString
                Response.LicenseType = ResponseStore.TransformStringToLicenseTypeEnum(LfInfo.LicenseTypeName)
                Response.ProductMode = ResponseStore.TransformStringToProductMode(LfInfo.ProductMode)
                Dim Message As String = "The machine has rights for running " & ProductName & Environment.NewLine

                Response.Message = Message.ToString
                LogToFile("XML Controller -> HaveIRight -> Granted")
                Return Response
            End If
        End Function

        ''' <summary>
        ''' Returns the data entered in the untrusted-client form, or Nothing when the form is not
        ''' closed with OK.
        ''' </summary>
        Private Function RetrieveUnthrustedClientData() As Lorvivex.LicenseManagementSystem.ServiceProxy.Lorvivex.LicenseManagementSystem.ServiceLayerContract.Contracts.POCOUntrustedclients
            Dim frm As New frmUntrustedClientData
            Dim usrData As POCOUntrustedclients

            If frm.ShowDialog() <> DialogResult.OK Then
                Return Nothing
            Else
                ' CurrentItem is read before Dispose so the returned data outlives the form.
                usrData = frm.CurrentItem
                frm.Dispose()
                Return usrData
            End If
        End Function

#End Region

#Region "Private Operations."

        ''' <summary>
        ''' True as soon as any configured destination path holds a file; it says nothing about
        ''' whether that file can be decrypted.
        ''' </summary>
        Private Function ExistsLicenseFile() As Boolean
            For Each path As String In AgentConfig.Instance.LicenseFileDestinationPathList
                If File.Exists(path) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Loads every existing file from the configured paths, keeps those that decrypt, and
        ''' returns the one with the latest CreationFileDate. It throws
        ''' SerializationLicenseFileProblemException instead of returning Nothing when none loads.
        ''' The method is Friend and implements the interface member TryLoadLicenseFile.
        ''' </summary>
        Friend Function TryLoadAndDecryptLicenseFile() As Lorvivex.LicenseManagementSystem.Misc.ILicenseFile Implements IXMLController.TryLoadLicenseFile
            Dim lstLF As New List(Of ILicenseFile)
            Dim result As Misc.ILicenseFile
            For Each path As String In AgentConfig.Instance.LicenseFileDestinationPathList
                If File.Exists(path) Then
                    ' A file that fails to decrypt or deserialize comes back as Nothing and is
                    ' simply skipped.
                    result = Me.TryLoadAndDecryptLicenseFileByPath(path)
                    If Not IsNothing(result) Then
                        lstLF.Add(result)
                    End If
                End If
            Next

            ' This exception type is one of those mapped to FileSerializationProblem in
            ' CanRunProgram and CanUpdateProgram.
            If lstLF.Count = 0 Then
                Throw New Misc.Main.SerializationLicenseFileProblemException("No se pudo cargar ningún archivo de licencias")
            End If

            'Cogemos la licencia que ha sido creada más tarde y que corresponda con nuestro archivo.
            'Esto lo hacemos para evitar problemas de que imcluso en ocasiones lleguemos a tener dos archivos
            'de licencias distintas.
            Dim MaxLdate = lstLF.Max(Function(f As ILicenseFile) f.RootNode.CreationFileDate)
            ' When several files share the newest creation date, the first one in
            ' LicenseFileDestinationPathList order wins.
            Dim rslt = lstLF.Where(Function(f As ILicenseFile) f.RootNode.CreationFileDate = MaxLdate).First


            Return rslt
        End Function
        ''' <summary>
        ''' The file holds an encrypted body followed by a 32-byte encrypted key block. The block is
        ''' decrypted with a fixed key taken from the first 24 characters of an MD5 hash of a
        ''' constant passphrase. The resulting key, with the same initialisation vector, decrypts
        ''' the body, which is then XML-deserialized as LicenseFile. Any exception on the way gives
        ''' Nothing.
        ''' </summary>
        Private Function TryLoadAndDecryptLicenseFileByPath(path As String) As ILicenseFile
            Try
                Dim License As ILicenseFile = MiscIoC.Container.Resolve(Of ILicenseFile)()
                Dim HashCalculator As HashCalculator = New HashCalculator()
                ' UTF-8 turns the hash characters into the key bytes.
                Dim ascii As Encoding = New UTF8Encoding()
                ' The same 8-byte initialisation vector is used for both the key block and the
                ' body.
                Dim InitVector As Byte() = {8, 7, 6, 5, 4, 3, 2, 1}
                Dim bAraykeyfirst As Byte() = ascii.GetBytes(HashCalculator.getMD5Hash("LICENSE_FILE_KEY_PASSPHRASE").Substring(0, 24))
                Dim licensebytes As Byte() = loadByteArrayfromFile(path)

                Dim lKeyByteArray(31) As Byte
                ' The key block is the last 32 bytes. For a 1056-byte file it is bytes 1024 to
                ' 1055 and the body is bytes 0 to 1023; a file under 32 bytes makes BlockCopy
                ' throw, and the catch returns Nothing.
                System.Buffer.BlockCopy(licensebytes, licensebytes.Length - 32, lKeyByteArray, 0, 32)
                Dim lKeyEncrypted As Byte() = New TripleDes(bAraykeyfirst, InitVector).Decrypt(lKeyByteArray)

                ' VB array bounds are inclusive, so an upper bound of Length - 33 gives exactly
                ' Length - 32 elements.
                Dim licenseByteArray(licensebytes.Length - 32 - 1) As Byte
                System.Buffer.BlockCopy(licensebytes, 0, licenseByteArray, 0, licensebytes.Length - 32)
                ' The decrypted key block serves as the key for the body.
                Dim licenseDecryptor As TripleDes = New TripleDes(lKeyEncrypted, InitVector)

                ' Deserialization failures are also caught below, so a corrupt file reads as
                ' absent rather than raising an error.
                Return MiscIoC.Container.Resolve(Of ISerializer)().XMLDeSerializeFromBytes(Of Misc.Main.LicenseFile)(licenseDecryptor.Decrypt(licenseByteArray))
            Catch ex As Exception
                ' Each failure is silent here; TryLoadAndDecryptLicenseFile reports only the case
                ' where no file loaded.
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Reads the whole file into memory; CInt throws OverflowException for files over
        ''' Integer.MaxValue bytes.
        ''' </summary>
        Private Function loadByteArrayfromFile(ByVal Path As String) As Byte()
            Dim fInfo As New FileInfo(Path)
            Dim numBytes As Long = fInfo.Length
            Dim fStream As New FileStream(Path, FileMode.Open, FileAccess.Read)
            Dim br As New BinaryReader(fStream)
            Dim data As Byte() = br.ReadBytes(CInt(numBytes))
            br.Close()
            fStream.Close()
            Return data
        End Function
        ''' <summary>
        ''' Before calling this method, check if we already have a license. If not, try to check if we can run the program
        ''' with a license file.
        ''' We assume the licensefile it's been downloaded.
        ''' </summary>
        ''' <param name="ProductName"></param>
        ''' <param name="MayorVersion"></param>
        ''' <returns>IResponse</returns>

        Private Function CanIAlreadyRun(ProductName As String, VersionId As Integer, MayorVersion As Integer, ModeId As Integer) As LicenseCheckExecuteVersionInfo
            ' Tries the local file first and then, only if that grants nothing, one download. A
            ' reload happens only when TryDownloadLicenseFile reports success, unlike
            ' CanRunProgram's retry. It returns the execution info or Nothing, never a response.
            Dim responseCheckExecute As LicenseCheckExecuteVersionInfo
            '1. Check if the License File exists 
            '1.a. If it's so, decrypt the license file
            If Me.ExistsLicenseFile() Then
                ' When a file exists but none decrypts, this throws
                ' SerializationLicenseFileProblemException, and CanIRunWithoutUI does not catch
                ' it.
                _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                responseCheckExecute = _LicenseFile.CheckForExecuteVersion(ProductName, MayorVersion, ModeId)
                If Not IsNothing(responseCheckExecute) Then
                    Return responseCheckExecute
                Else
                    If _WsController.TryDownloadLicenseFile Then
                        _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                        responseCheckExecute = _LicenseFile.CheckForExecuteVersion(ProductName, MayorVersion, ModeId)
                        If Not IsNothing(responseCheckExecute) Then
                            Return responseCheckExecute
                        End If
                    End If
                End If
            Else
                ' With no local file, a failed download leaves _LicenseFile untouched and the
                ' method returns Nothing.
                If _WsController.TryDownloadLicenseFile Then
                    _LicenseFile = Me.TryLoadAndDecryptLicenseFile()
                    responseCheckExecute = _LicenseFile.CheckForExecuteVersion(ProductName, MayorVersion, ModeId)
                    If Not IsNothing(responseCheckExecute) Then
                        Return responseCheckExecute
                    End If
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a client request from the supplied credentials with no auth key, demo allowed and
        ''' no untrusted-client data, and returns the server's answer.
        ''' </summary>
        Private Function MakeRequestUsernameAndPassword(ProductName As String, VersionId As Integer, MayorVersion As Integer, ModeId As Integer, UserName As String, Password As String) As POCOResponseToRequest
            '3. Hacemos la petición
            LogToFile("XML Controller -> MakeRequestUsernameAndPassword -> Se procede a hacer una petición")
            Dim reqInfo As New RequestFromAgentInformation
            With reqInfo
                .AuthKey = Nothing
                .ClientPassword = Password
                .ClientUsername = UserName
                .ComputerName = AgentConfig.Instance.ComputerName
                .ComputerUserName = AgentConfig.Instance.ComputerCurrentUserName
                .DistributorPassword = String.Empty
                .DistributorUsername = String.Empty
                .IHaveAnAuthKey = False
                ' Like ClientCase, this throws FormatException if IDAgent is not an integer.
                .IdAgent = Integer.Parse(AgentConfig.Instance.IDAgent)
                .IdLicenseType = 0
                .IdMode = ModeId
                .IdUniqueComputer = AgentConfig.Instance.IdUniqueComputer
                .IdVersion = VersionId
                .ImAClient = True
                .ImADistributor = False
                .TheLicenseIsForADistributor = False
                ' Unlike ClientCase, the demo permission is always requested here.
                .AllowDemo = True
            End With

            Dim responseToRequest As POCOResponseToRequest = _WsController.MakeAnAutomaticRequest(reqInfo, Nothing)
            Return responseToRequest
        End Function

        ''' <summary>
        ''' Comprueba si lo que hay es una licencia Demo.
        ''' </summary>
        ''' <param name="licenseCheckExecuteVersionInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function IsDemo(licenseCheckExecuteVersionInfo As LicenseCheckExecuteVersionInfo) As Boolean
            ' Case-sensitive prefix test that includes the trailing space: "Demo X" is a demo,
            ' while "demo X" and "Demo" alone are not. A Nothing LicenseType would throw
            ' NullReferenceException.
            Return licenseCheckExecuteVersionInfo.LicenseType.StartsWith("Demo ")
        End Function

        ''' <summary>
        ''' Copruebo si existe el archivo IdH
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ExistsIdHFile() As Boolean
            ' True when any configured IdH path holds a file; the content is not checked here.
            For Each path As String In AgentConfig.Instance.IDUniqueHistoryPathList
                If File.Exists(path) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Comprueba si los parámetros del equipo han cambiado y si se corresponden con los que se utilizaron para crear la licencia que tenemos
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CheckIdUniqueChangeWithIdH() As IResponse
            ' Returns Nothing only after a history entry reproduced the license file's unique ID
            ' and the server was asked to move the license to this computer's current ID. Every
            ' other outcome is a LicenseFileNoForThisPC response with a reason. It reads
            ' _LicenseFile, so a license file must already be loaded.
            If Not ExistsIdHFile() Then
                LogToFile(" XML Controller -> CheckIdUniqueChangeWithIdH -> El archivo IdH no existe. NO se puede comprobar la compatibilidad")
                Return ResponseStore.CreateIResponse(EnumResponseCode.LicenseFileNoForThisPC, "This File is not for me and IdH file doesn't exists")
            End If

            'Abro el archivo Idh

            Dim IdHistory As List(Of IdUniqueComputerGenerationInfo) = AgentConfig.Instance.GetIdUniqueHistoriy

            ' An IdH file that exists but yields no list is treated like a missing one.
            If IdHistory Is Nothing Then
                LogToFile(" XML Controller -> CheckIdUniqueChangeWithIdH -> El archivo IdH existe pero no contiene información")
                Return ResponseStore.CreateIResponse(EnumResponseCode.LicenseFileNoForThisPC, "This File is not for me and IdH file doesn't contains info")
            End If

            'Tengo registros en el archivo IdH, sólo queda comprobar si hay alguno compatible con el nuevo equipo
            Dim UserData As DataClient = AgentConfig.Instance.GetClientData

            ' The stored client credentials are needed to authenticate the ID change on the
            ' server.
            If UserData Is Nothing Then
                LogToFile(" XML Controller -> CheckIdUniqueChangeWithIdH -> El archivo IdH no existe y hay registros compatibles, pero no existe el archivo Client")
                Return ResponseStore.CreateIResponse(EnumResponseCode.LicenseFileNoForThisPC, "This File is not for me and it doesn't exists cliente data for autentication")
            End If

            ' The current ID is the target of the change; the ID stored in the loaded license file
            ' is the source.
            Dim myIdUnique As String = AgentConfig.Instance.IdUniqueComputer
            Dim OldMyIdUnique As String = _LicenseFile.RootNode.UniqueIdComputer
            ' This local hides the class field of the same name within this method.
            Dim _InfoExtractor As Lorvivex.LicenseManagementSystem.Misc.ISysInfoExtractor = MiscIoC.Container.Resolve(Of ISysInfoExtractor)()


            ' Each history row recomputes the computer ID from the InstallationDate saved in that
            ' row. If the result equals the ID inside the license file, this computer is taken to
            ' be the one the license was issued to, with changed parameters.
            For Each row As IdUniqueComputerGenerationInfo In IdHistory
                'Recalculo el ID Unique a partir de cada uno de los puntos de la IdH
                If _InfoExtractor.IdUniqueComputer(row.CreationParameters("InstallationDate")) = OldMyIdUnique Then
                    'Puedo hacer el cambio, así que la envío al Servidor
                    LogToFile(" XML Controller -> CheckIdUniqueChangeWithIdH -> Encontrado ID compatible. Cambiando el ID del equipo en el sistema de licencias")
                    ' The server is asked to move the license from the old ID to the current one
                    ' using the stored credentials.
                    _WsController.ComputerChangeIdUnique(OldMyIdUnique, myIdUnique, UserData.UserName, UserData.Password)
                    LogToFile(" XML Controller -> CheckIdUniqueChangeWithIdH -> ID cambiada")
                    'Ya sólo queda descargar el nuevo archivo de licencias
                    If _WsController.TryDownloadLicenseFile() Then
                        ' After the ID change, the server's file should match this computer's new
                        ' ID.
                        LogToFile(" XML Controller -> CheckIdUniqueChangeWithIdH -> Nuevo archivo de licencia descargado")
                    Else
                        LogToFile(" XML Controller -> CheckIdUniqueChangeWithIdH -> No se ha podido descargar el nuevo archivo de licencia")
                    End If
                    ' Nothing is returned whether or not the download worked; CanRunProgram then
                    ' reloads whatever file is on disk.
                    Return Nothing
                End If
            Next

            'No existe un ID compatible con los registros del archivo Idh

            LogToFile(" XML Controller -> CheckIdUniqueChangeWithIdH -> No se ha encontrado ninguna entrada compatible en el archivo IdH")
            ' Reached when no history row reproduces the license file's ID.
            Return ResponseStore.CreateIResponse(EnumResponseCode.LicenseFileNoForThisPC, "This File is not for me and IdH file doesn't contains info with data OK")
        End Function

#End Region

    End Class

End Namespace
