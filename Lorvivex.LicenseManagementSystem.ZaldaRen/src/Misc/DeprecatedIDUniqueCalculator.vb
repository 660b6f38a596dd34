Imports Lorvivex.LicenseManagementSystem.Misc.Main

Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    ''' <summary>
    ''' Ids únicos con que versiones anteriores del agente identificaban este equipo, para que el
    ''' servidor los enlace con el actual (BackwardcompatibilityProcess). El cálculo anterior no
    ''' tenía en cuenta la fecha de instalación.
    ''' </summary>
    Public Class DeprecatedIDUniqueCalculator
        Public Function CalcularClaves() As List(Of String)
            Dim parameters = New SysInfoExtractor().CreationParametersForIdUniqueComputer()
            parameters.Remove("InstallationDate")
            Return New List(Of String) From {SysInfoExtractor.CalculateId(parameters)}
        End Function
    End Class
End Namespace
