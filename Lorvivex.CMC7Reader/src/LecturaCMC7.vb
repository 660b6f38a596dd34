''' <summary>
''' Result of a read, parsed as the line of a Spanish cheque. Zero-based positions of the 35
''' symbols:
'''   0 S3 | 1-7 cheque number | 8 its check digit | 9-12 bank | 13 S3 |
'''   14 S5 | 15-18 office |
'''   19 check digit of bank and office | 20-29 account |
'''   30 check digit of the account | 31-32 cheque type | 33 check digit of the identification
'''   code | 34 S1.
''' The spaces of the printed line fall after positions 13, 18 and 29. A field holds the
''' display text of its symbols, so an unread digit shows as the NoDetectado text ("_").
''' </summary>
Public NotInheritable Class LecturaCMC7
    Implements ICMC7Read

    Public ReadOnly Property [Error] As Boolean Implements ICMC7Read.Error
    Public ReadOnly Property ErrorMessage As String = String.Empty Implements ICMC7Read.ErrorMessage
    Public ReadOnly Property RawRead As String = String.Empty Implements ICMC7Read.RawRead
    Public ReadOnly Property GlobalConfidence As Double Implements ICMC7Read.GlobalConfidence
    Public ReadOnly Property EnumCheckType As EnumCheckType = EnumCheckType.NotDefined Implements ICMC7Read.EnumCheckType
    Public ReadOnly Property CheckNumber As String = String.Empty Implements ICMC7Read.CheckNumber
    Public ReadOnly Property Bank As String = String.Empty Implements ICMC7Read.Bank
    Public ReadOnly Property Office As String = String.Empty Implements ICMC7Read.Office
    Public ReadOnly Property AccountNumber As String = String.Empty Implements ICMC7Read.AccountNumber
    Public ReadOnly Property DCCheckNumber As String = String.Empty Implements ICMC7Read.DCCheckNumber
    Public ReadOnly Property DCIdentificationCode As String = String.Empty Implements ICMC7Read.DCIdentificationCode
    Public ReadOnly Property DCBankAndOffice As String = String.Empty Implements ICMC7Read.DCBankAndOffice
    Public ReadOnly Property DCAccountNumber As String = String.Empty Implements ICMC7Read.DCAccountNumber

    ''' <summary>
    ''' A read that could not run.
    ''' </summary>
    Friend Sub New(MensajeError As String)
        [Error] = True
        ErrorMessage = MensajeError
    End Sub

    ''' <summary>
    ''' The symbols of the boxes in order, with the confidence (0 to 1) of each. Confidence is
    ''' the mean over the 35 positions of a line, in percent. When no box holds a symbol there
    ''' is no line: RawRead stays empty and ErrorMessage says so.
    ''' </summary>
    Friend Sub New(Simbolos As List(Of EnumCMC7), Confianzas As List(Of Double))
        If Simbolos.All(Function(s) s = EnumCMC7.NoDetectado) Then
            ErrorMessage = "No se ha detectado ninguna línea CMC7"
            Return
        End If
        Dim textos As List(Of String) = Simbolos.Select(Function(s) ConfiguracionMostrarCaracteres(s)).ToList()
        RawRead = String.Concat(textos)
        GlobalConfidence = 100 * Confianzas.Sum() / InfoCaracter.NumeroCaracteres

        Dim Campo = Function(Inicio As Integer, Largo As Integer) String.Concat(textos.Skip(Inicio).Take(Largo))
        CheckNumber = Campo(1, 7)
        DCCheckNumber = Campo(8, 1)
        Bank = Campo(9, 4)
        Office = Campo(15, 4)
        DCBankAndOffice = Campo(19, 1)
        AccountNumber = Campo(20, 10)
        DCAccountNumber = Campo(30, 1)
        DCIdentificationCode = Campo(33, 1)
        Dim tipo As Integer
        If Integer.TryParse(Campo(31, 2), tipo) AndAlso [Enum].IsDefined(GetType(EnumCheckType), tipo) Then
            EnumCheckType = CType(tipo, EnumCheckType)
        End If
    End Sub
End Class
