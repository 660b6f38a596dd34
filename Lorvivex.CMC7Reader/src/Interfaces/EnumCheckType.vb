Namespace Interfaces
    ''' <summary>
    ''' Cheque type. The two-digit type field of the line holds the value itself (see
    ''' LecturaCMC7); any other value is NotDefined.
    ''' </summary>
    Public Enum EnumCheckType
        NotDefined = 0
        Carburante = 1
        CurrentAccount = 2
        CurrentAccountNR = 3
        Bank = 4
        BankNR = 5
        Salary = 6
        Trip = 7
        DebitNotelCC = 8
        DebitNoteCCNR = 9
        DomicilePayment = 10
        DomicilePaymentNR = 11
    End Enum
End Namespace
