Namespace Interfaces
    ''' <summary>
    ''' Controlador que decide con el archivo de licencias (Controllers.XMLController).
    ''' </summary>
    Public Interface IXMLController
        Function CanRunProgram(ProductName As String, versionId As Integer, MayorVersion As Integer, IdProductMode As Integer) As IResponse
        Function CanIRunBackwardCompatibility(ProductName As String, VersionId As Integer, MayorVersion As Integer, ModeId As Integer, ExtraData As String) As IResponse
        Function CanIRunWithoutUI(ProductName As String, VersionId As Integer, MayorVersion As Integer, ModeID As Integer, UserName As String, Password As String) As IResponse
        Function CanUpdateProgram(ProductName As String, MayorVersion As Integer, IdProductMode As Integer) As IResponse
        Function GiveMeMyIdComputer() As IResponse
        Function HaveIRight(ProductName As String, MayorVersion As Integer) As IResponse
        Function TryLoadLicenseFile() As Global.Lorvivex.LicenseManagementSystem.Misc.ILicenseFile
    End Interface
End Namespace
