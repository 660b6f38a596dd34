Namespace Interfaces
    ''' <summary>
    ''' Tipo de licencia (ResponseStore.TransformStringToLicenseTypeEnum). 021 usa para los mismos
    ''' tipos los nombres Final, FinalDemo, ProductDemo, SecondaryOwner y SecondaryOwnerDemo.
    ''' </summary>
    Public Enum EnumlicenseType
        disabled = 0
        Demo_client = 1
        FinalDemo = 1
        final_client = 2
        Final = 2
        Demo_Distribuidor = 3
        ProductDemo = 3
        final_Distribuidor = 4
        Demo_Integrador = 5
        SecondaryOwnerDemo = 5
        final_integrador = 6
        SecondaryOwner = 6
    End Enum
End Namespace
