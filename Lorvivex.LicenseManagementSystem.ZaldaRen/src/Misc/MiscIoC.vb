Namespace Global.Lorvivex.LicenseManagementSystem.Misc.Main
    ''' <summary>
    ''' Contenedor de las utilidades del agente (extractor de datos del equipo, archivo de
    ''' licencias, serializador). Cada Resolve da un objeto nuevo.
    ''' </summary>
    Public NotInheritable Class MiscIoC
        Public Shared ReadOnly Property Container As IUnityContainer = CreateContainer()

        Private Sub New()
        End Sub

        Private Shared Function CreateContainer() As IUnityContainer
            Dim c As IUnityContainer = New UnityContainer()
            c.RegisterType(Of ISysInfoExtractor, SysInfoExtractor)()
            c.RegisterType(Of ILicenseFile, LicenseFile)()
            c.RegisterType(Of ISerializer, Serializer)()
            Return c
        End Function
    End Class
End Namespace
