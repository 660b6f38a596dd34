Namespace Interfaces
    ''' <summary>
    ''' Result of one read. Error is set when the read could not run (no licence, no pattern file,
    ''' a failing image); a line that is not found is no error but a GlobalConfidence of 0 with an
    ''' empty RawRead. GlobalConfidence goes from 0 to 100. The fields are never Nothing.
    ''' </summary>
    Public Interface ICMC7Read
        ReadOnly Property [Error] As Boolean
        ReadOnly Property ErrorMessage As String
        ReadOnly Property RawRead As String
        ReadOnly Property GlobalConfidence As Double
        ReadOnly Property EnumCheckType As EnumCheckType
        ReadOnly Property CheckNumber As String
        ReadOnly Property Bank As String
        ReadOnly Property Office As String
        ReadOnly Property AccountNumber As String
        ReadOnly Property DCCheckNumber As String
        ReadOnly Property DCIdentificationCode As String
        ReadOnly Property DCBankAndOffice As String
        ReadOnly Property DCAccountNumber As String
    End Interface
End Namespace
