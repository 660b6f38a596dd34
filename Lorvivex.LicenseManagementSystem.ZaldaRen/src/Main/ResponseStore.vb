Imports Lorvivex.LicenseManagementSystem.Misc
Imports Lorvivex.LicenseManagementSystem.LogSystem.Main
Imports Microsoft.Practices.Unity

Namespace Main
''' <summary>
''' The module is kept out of COM, so COM clients cannot reach these factories directly.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Module ResponseStore

    ''' <summary>
    ''' Every creator in the table has this shape. The code is passed in so a creator can stamp it
    ''' on the response without knowing which key selected it.
    ''' </summary>
    Private Delegate Function IResponseCreator(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse

    ''' <summary>
    ''' This table has one creator per response code. It is filled once in the module constructor
    ''' and never changed afterwards, so lookups need no locking.
    ''' </summary>
    Private ReadOnly _Dicc As Dictionary(Of Interfaces.EnumResponseCode, IResponseCreator)


    ''' <summary>
    ''' The module constructor runs once, before the first use of any member. Dictionary.Add throws
    ''' on a duplicate key, so registering a code twice makes the whole module fail to initialise.
    ''' </summary>
    Sub New()
        _Dicc = New Dictionary(Of Interfaces.EnumResponseCode, IResponseCreator)
        _Dicc.Add(Interfaces.EnumResponseCode.ioFail, AddressOf CreateIResponseForIOFail)
        _Dicc.Add(Interfaces.EnumResponseCode.UnauthorizedAccess, AddressOf CreateIResponseForUnauthorizedAccess)
        _Dicc.Add(Interfaces.EnumResponseCode.WebserviceTimeOut, AddressOf CreateIResponseForWebserviceTimeOut)
        _Dicc.Add(Interfaces.EnumResponseCode.AgentNotFound, AddressOf CreateIResponseForAgentNotFound)
        _Dicc.Add(Interfaces.EnumResponseCode.problemSerializingLicenseFile, AddressOf CreateIResponseForProblemSerializingLicenseFile)
        _Dicc.Add(Interfaces.EnumResponseCode.ThisFileIsNotForMe, AddressOf CreateIResponseForThisFileIsNotForMe)
        _Dicc.Add(Interfaces.EnumResponseCode.OperationGranted, AddressOf CreateIResponseForOperationGranted)
        _Dicc.Add(Interfaces.EnumResponseCode.Unauthorized, AddressOf CreateIResponseForUnauthorized)
        _Dicc.Add(Interfaces.EnumResponseCode.CancelledByUser, AddressOf CreateIResponseForCancelledByUser)
        _Dicc.Add(Interfaces.EnumResponseCode.WebOperations, AddressOf CreateIResponseForWebOperations)
        _Dicc.Add(Interfaces.EnumResponseCode.NotImplementedFunction, AddressOf CreateIresponseForNotImplementedFunction)
        _Dicc.Add(Interfaces.EnumResponseCode.PreactivatedKeyRejected, AddressOf CreateIresponseForPreactivatedKeyRejected)
        _Dicc.Add(Interfaces.EnumResponseCode.LicenseFileNotFound, AddressOf CreateIResponseForLicenseFileNotFound)
        _Dicc.Add(Interfaces.EnumResponseCode.YouHaveNotRights, AddressOf CreateIResponseForYouHaveNotRights)


    End Sub

    ''' <summary>
    ''' Creates a Iresponse.
    ''' </summary>
    ''' <param name="Code">The expected response-ResponseCode.</param>
    ''' <param name="AdditionalData">Additional noted data.</param>
    ''' <returns>An Iresponse-implementation instance.</returns>
    Public Function CreateIResponse(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        ' Item throws KeyNotFoundException for a code with no registered creator. Any new
        ' EnumResponseCode member must be added to the table before it is passed here.
        Return _Dicc.Item(Code).Invoke(Code, AdditionalData)
    End Function


    ''' <summary>
    ''' Creates a Iresponse.
    ''' </summary>
    ''' <param name="Code">The expected response-ResponseCode.</param>
    ''' <param name="AdditionalData">Additional noted data.</param>
    ''' <param name="Reason">Reason of the answer.</param>
    ''' <returns>An Iresponse-implementation instance.</returns>
    Public Function CreateIResponse(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String, ByVal Reason As String) As Interfaces.IResponse
        ' The creator has already built and logged its default message by this point. The log
        ' therefore shows that default text, not the Reason applied below.
        Dim _Response = CreateIResponse(Code, AdditionalData)
        _Response.Reason = Reason
        ' With only a Reason given, it also replaces the creator's guide message, so Message and
        ' Reason come out identical.
        _Response.Message = Reason

        Return _Response
    End Function

    ''' <summary>
    ''' Creates a Iresponse.
    ''' </summary>
    ''' <param name="Code">The expected response-ResponseCode.</param>
    ''' <param name="AdditionalData">Additional noted data.</param>
    ''' <param name="Reason">Reason of the answer.</param>
    ''' <param name="message">The guide message.</param>
    ''' <returns>An Iresponse-implementation instance.</returns>
    Public Function CreateIResponse(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String, ByVal Reason As String, ByVal message As String) As Interfaces.IResponse
        ' The creator has already logged its default message by this point. The Reason and message
        ' set below replace it on the returned object only.
        Dim _Response = CreateIResponse(Code, AdditionalData)
        _Response.Reason = Reason
        _Response.Message = message

        Return _Response
    End Function

    ''' <summary>
    ''' Creates a the IResponse for an Operation Granted.
    ''' </summary>
    ''' <param name="CheckInfo">Informacion from the license file.</param>
    ''' <returns>An Iresponse-implementation instance.</returns>
    Public Function CreateIResponseGranted(ByVal CheckInfo As LicenseCheckExecuteVersionInfo) As Interfaces.IResponse
        ' This path skips the creator table, so a granted check built from a license file writes
        ' nothing to the log.
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()

        _Response.Code = Interfaces.EnumResponseCode.OperationGranted
        _Response.Response = True
        _Response.Reason = "Operation Granted"
        ' The license details travel as key/value pairs through AddDataValue, not in the single
        ' AdditionalData string.
        _Response.AdditionalData = String.Empty

        _Response.ExpireDate = CheckInfo.ExpireDate
        ' Text not listed in the helper below becomes disabled, so a granted response can still
        ' carry a disabled license type or product mode.
        _Response.LicenseType = TransformStringToLicenseTypeEnum(CheckInfo.LicenseType)
        _Response.ProductMode = TransformStringToProductMode(CheckInfo.ProductMode)

        Dim sb As New Text.StringBuilder("Operation Granted " & Environment.NewLine)

        _Response.Message = sb.ToString

        ' Each item is expected as "key#value". For example, "Seats#5" adds key "Seats" with value
        ' "5", and "Seats##5" gives the same result because empty parts are dropped. In
        ' "Seats#5#x" the third part is ignored. An item with no '#' leaves a single part, so
        ' reading _spt(1) throws IndexOutOfRangeException.
        For Each item In CheckInfo.AdditionalData
            ' Nothing in a Char array is Chr(0), so both '#' and the null character act as
            ' separators.
            Dim _spt = item.Split(New Char() {"#"c, Nothing}, StringSplitOptions.RemoveEmptyEntries)
            _Response.AddDataValue(_spt(0), _spt(1))
        Next
        Return _Response

    End Function

    ''' <summary>
    ''' Creates a IResponse interface from a IServerInformationResponse interface instance.
    ''' </summary>
    ''' <param name="info">A IServerInformationResponse interface instance which data will be copied into the IREsponse interface instance.</param>
    ''' <returns>An interface implementing IResponse interface .</returns>
    Public Function CreateIResponseFromServerInformation(ByVal info As Interfaces.IServerInformationResponse) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()

        ' This is the enum's zero value, not one of the codes in the creator table. Callers tell
        ' this report apart by its data values.
        _Response.Code = 0
        ' The report counts as a positive answer only when no attention is required.
        _Response.Response = Not info.AttentionRequired
        ' The flags are stored as Boolean.ToString text, "True" or "False", so readers must
        ' compare against those exact strings.
        _Response.AddDataValue("AttentionRequired", info.AttentionRequired.ToString)
        _Response.AddDataValue("RunningInAServerOS", info.RunningInAServerOS.ToString)
        _Response.AddDataValue("RunningInRDP", info.RunningInRDP.ToString)
        _Response.AddDataValue("RunningInIIS", info.RunningInIIS.ToString)
        _Response.AddDataValue("RunningInTerminalServer", info.RunningInTerminalServer.ToString)
        _Response.AddDataValue("RunningInCitrix", info.RunningInCitrix.ToString)
        _Response.AddDataValue("RunningInApache", info.RunningInApache.ToString)

        ' OtherData is passed through unchanged.
        _Response.AddDataValue("OtherData", info.OtherData)

        Return _Response
    End Function

#Region "Single Object Creators"

    ''' <summary>
    ''' Creates a IResponse interface for a NotImplementedFunction code.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIresponseForNotImplementedFunction(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        ' Every failure creator below starts the same way: Response is False, ExpireDate is empty,
        ' and license type and product mode are disabled. A caller can therefore rely on disabled
        ' values whenever Response is False.
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        ' The code is set to NotImplementedFunction whatever Code was passed in.
        _Response.Code = Interfaces.EnumResponseCode.NotImplementedFunction
        _Response.Response = False
        ' AdditionalData names the missing operation. For example, "Renew" gives "Operation Renew
        ' Not Implemented".
        _Response.Reason = "Operation " & AdditionalData & " Not Implemented"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("The Operation " & AdditionalData & " Not Implemented" & Environment.NewLine)

        ' Unlike the other table creators, this one writes nothing to the log.
        _Response.Message = sb.ToString

        Return _Response
    End Function

    ''' <summary>
    ''' Creates a IResponse interface for a OperationGranted code.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForOperationGranted(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        ' Code comes from the caller, which is the table key itself when reached through
        ' CreateIResponse.
        _Response.Code = Code
        _Response.Response = True
        _Response.Reason = "Operation Granted"
        _Response.AdditionalData = AdditionalData
        ' Reached through the table, a granted response has no expiry date and disabled license
        ' values. Only CreateIResponseGranted fills them from a license file.
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("Operation Granted " & Environment.NewLine)

        _Response.Message = sb.ToString
        ' Every creator in the table except NotImplementedFunction logs its message followed by
        ' AdditionalData through LogError, whatever the outcome.
        Log.LogError(_Response.Message & " " & AdditionalData)
        Return _Response
    End Function

    ''' <summary>
    ''' Creates a IResponse interface for a WebOperations code.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForWebOperations(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        ' Reason and Message differ here. The reason asks for a restart, while the guide message
        ' only reports a delay.
        _Response.Reason = "Web operations. Restart recomended"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("Operation delayed " & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)
        Return _Response
    End Function

    ''' <summary>
    ''' Creates a IResponse interface for an IO Failed error.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForIOFail(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "IO Failed"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        ' The guide message spans several lines, each ending with Environment.NewLine, so it can
        ' be shown to the user as it stands.
        Dim sb As New Text.StringBuilder("IO.IOException, The file from the Webservice could not be saved to disk. " & Environment.NewLine)
        sb.Append("Check license file folder in the Agent Configuration" & Environment.NewLine)
        sb.Append("Maybe the drive is full" & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

    ''' <summary>
    ''' Creates a IResponse interface for an Webservice UnauthorizedAccess error.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForUnauthorizedAccess(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "IO Failed"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        ' The message names the exception type and the likely cause, which is missing write rights
        ' on the license file folder from the Agent Configuration.
        Dim sb As New Text.StringBuilder("SystemException UnauthorizedAccessException, The file from the Webservice could not be saved to disk. " & Environment.NewLine)
        sb.Append("Check license file folder in the Agent Configuration" & Environment.NewLine)
        sb.Append("You haven't rights enought to write there" & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

    ''' <summary>
    ''' Creates a IResponse interface for an WebserviceTimeOut error.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForWebserviceTimeOut(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "Webservice Failed"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        ' The suggestion to retry appears only in the message. Response stays False, and nothing
        ' here retries.
        Dim sb As New Text.StringBuilder("Webservice Timeout, The file from the Webservice could not be retrieved. " & Environment.NewLine)
        sb.Append("Try again in a few minutes" & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

    ''' <summary>
    ''' Creates a IResponse interface for an AgentNotFound error.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForAgentNotFound(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "Security Failed"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        ' AdditionalData is appended to the logged text, so the agent Id passed there ends up in
        ' the log.
        Dim sb As New Text.StringBuilder("There's not any agent registeres in the database with such Id. " & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

#Region "Serializing"

    ''' <summary>
    ''' Creates a IResponse interface for a problemSerializingLicenseFile error.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForProblemSerializingLicenseFile(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "Serializing Failed"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("There was a problem serializing/deserializing " & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

    ''' <summary>
    '''  Creates a IResponse interface for a ThisFileIsNotForMe error.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForThisFileIsNotForMe(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "License File Failed"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        ' This response is meant for a license file that exists but belongs to another machine. An
        ' absent file uses LicenseFileNotFound instead.
        Dim sb As New Text.StringBuilder("The license file is not for this machine " & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

#End Region

    ''' <summary>
    '''  Creates a IResponse interface for an Unauthorized code.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForUnauthorized(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "Operation Unauthorized"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("Operation Unauthorized " & Environment.NewLine)
        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

    ''' <summary>
    '''  Creates a IResponse interface for an CancelledByUser code.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForCancelledByUser(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "Operation Cancelled by User"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("Operation Cancelled " & Environment.NewLine)
        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

    ''' <summary>
    '''  Creates a IResponse interface for an PreactivatedKeyRejected code.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIresponseForPreactivatedKeyRejected(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        ' This creator's Reason and Message differ only in the words "by server".
        _Response.Reason = "The preactivated key was rejected"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("The preactivated key was rejected by server" & Environment.NewLine)
        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

    ''' <summary>
    ''' Creates a IResponse interface for an LicenseFileNotFound code.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForLicenseFileNotFound(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        _Response.Reason = "License File Not Found"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("License File Not Found in this machine" & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

    ''' <summary>
    '''  Creates a IResponse interface for an YouHaveNotRights code.
    ''' </summary>
    ''' <param name="Code">An integer representation of the error.</param>
    ''' <param name="AdditionalData">Additional information of the response.</param>
    ''' <returns>An interface implementing IResponse interface.</returns>
    Private Function CreateIResponseForYouHaveNotRights(ByVal Code As Interfaces.EnumResponseCode, ByVal AdditionalData As String) As Interfaces.IResponse
        Dim _Response As Interfaces.IResponse = AgentIoC.Container.Resolve(Of Interfaces.IResponse)()
        _Response.Code = Code
        _Response.Response = False
        ' Reason and Message both say the license was not found in the file, even though the code
        ' is YouHaveNotRights.
        _Response.Reason = "License Not Found in LicenseFile"
        _Response.AdditionalData = AdditionalData
        _Response.ExpireDate = String.Empty
        _Response.LicenseType = Interfaces.enumlicenseType.disabled
        _Response.ProductMode = Interfaces.EnumProductMode.disabled

        Dim sb As New Text.StringBuilder("License Not Found in LicenseFile" & Environment.NewLine)

        _Response.Message = sb.ToString
        Log.LogError(_Response.Message & " " & AdditionalData)

        Return _Response
    End Function

#End Region

    ''' <summary>
    '''  Helper function to transform a string representation of a license inside the licensefile to an enumerated literal to apply to the IResponse interface.
    ''' </summary>
    ''' <param name="LicenseType">String representation of a License</param>
    ''' <returns>An enumerated literal representing the License</returns>
    Public Function TransformStringToLicenseTypeEnum(ByVal LicenseType As String) As Interfaces.enumlicenseType
        ' Only these six exact texts map to a license category. Anything else, including Nothing
        ' or text with extra spaces such as "Demo Cliente ", returns disabled rather than raising
        ' an error.
        Select Case LicenseType
            Case "Demo Cliente"
                Return Interfaces.enumlicenseType.Demo_client
            Case "Final Cliente"
                Return Interfaces.enumlicenseType.final_client
            Case "Demo Distribuidor"
                Return Interfaces.enumlicenseType.Demo_Distribuidor
            Case "Final Distribuidor"
                Return Interfaces.enumlicenseType.final_Distribuidor
            Case "Demo Integrador"
                Return Interfaces.enumlicenseType.Demo_Integrador
            Case "Final Integrador"
                Return Interfaces.enumlicenseType.final_integrador
            Case Else
                Return Interfaces.enumlicenseType.disabled
        End Select

    End Function

    ''' <summary>
    '''  Helper function to transform a string representation of a Product Mode inside the licensefile to an enumerated literal to apply to the IResponse interface.
    ''' </summary>
    ''' <param name="ProductMode">String representation of a Product Mode</param>
    ''' <returns>An enumerated literal representing the Product Mode</returns>
    Public Function TransformStringToProductMode(ByVal ProductMode As String) As Interfaces.EnumProductMode
        ' Only these five exact texts map to a product mode. Anything else, including Nothing or
        ' padded text such as "Pro ", returns disabled.
        Select Case ProductMode
            Case "Lite"
                Return Interfaces.EnumProductMode.lite
            Case "Standard"
                Return Interfaces.EnumProductMode.standard
            Case "Pro"
                Return Interfaces.EnumProductMode.pro
            Case "Full"
                Return Interfaces.EnumProductMode.full
            Case "Ultimate"
                Return Interfaces.EnumProductMode.Ultimate
            Case Else
                Return Interfaces.EnumProductMode.disabled
        End Select
    End Function


End Module
End Namespace
