Namespace Interfaces
    ''' <summary>
    ''' Códigos de respuesta del agente. 019 (ResponseStore, XMLController, Agent), 021 y 006
    ''' nombran la misma respuesta de formas distintas: cada pareja de nombres comparte valor.
    ''' 0 es la respuesta sin código (la de GetServerInformation).
    ''' </summary>
    Public Enum EnumResponseCode
        NothingValue = 0
        [Nothing] = 0
        OperationGranted = 1
        Granted = 1
        NotImplementedFunction = 2
        NotImplementedRequest = 2
        NoExisteFuncion = 2
        IOFail = 3
        ErrorWriting = 3
        UnauthorizedAccess = 4
        AccessDenied = 4
        WebserviceTimeOut = 5
        WSNOK = 5
        AgentNotFound = 6
        VersionNotFound = 6
        ProblemSerializingLicenseFile = 7
        FileSerializationProblem = 7
        ThisFileIsNotForMe = 8
        LicenseFileNoForThisPC = 8
        Unauthorized = 9
        LoginFailed = 9
        CancelledByUser = 10
        UserCanceledTheOperation = 10
        WebOperations = 11
        NoRightAndNoMoreLicensesAvailableNotAllowedFreeDemo = 11
        PreactivatedKeyRejected = 12
        CouldNotGetAnAccepetedRequest = 12
        LicenseFileNotFound = 13
        YouHaveNotRights = 14
        NoRighstForExecuteThisProgram = 14
    End Enum
End Namespace
