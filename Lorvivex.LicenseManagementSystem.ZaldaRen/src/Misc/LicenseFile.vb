Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    ''' <summary>
    ''' Contenido descifrado del archivo de licencias (obmezaLicenseFile.bin) que entrega el
    ''' servidor: para qué equipo es y qué licencias da.
    ''' </summary>
    Public Interface ILicenseFile
        Property RootNode As LicenseFileRootNode
        Property DataNodes As List(Of LicenseFileDataNode)
        ''' <summary>True si el archivo es para el equipo con ese Id único.</summary>
        Function CheckIdUnique(ByVal IdUniqueComputer As String) As Boolean
        ''' <summary>La licencia que deja ejecutar esa versión mayor en esa modalidad (o superior); Nothing si no hay.</summary>
        Function CheckForExecuteVersion(ByVal ProductName As String, ByVal MayorVersion As Integer, ByVal IdProductMode As Integer) As LicenseCheckExecuteVersionInfo
        ''' <summary>True si hay licencia para actualizar a esa versión mayor.</summary>
        Function ChekForUpdateVersion(ByVal ProductName As String, ByVal MayorVersion As Integer, ByVal IdProductMode As Integer) As Boolean
    End Interface

    Public Class LicenseFileRootNode
        Public Property UniqueIdComputer As String
        Public Property CreationFileDate As DateTime
    End Class

    ''' <summary>
    ''' Una licencia del archivo. ProductMode: Lite, Standard, Pro, Full o Ultimate; LicenseTypeName:
    ''' "Demo Cliente", "Final Cliente", "Demo Distribuidor"...; AdditionalData: "clave#valor".
    ''' </summary>
    Public Class LicenseFileDataNode
        Public Property ProgramName As String
        Public Property MayorVersion As Integer
        Public Property CaducityDate As DateTime?
        Public Property ProductMode As String
        Public Property LicenseTypeName As String
        Public Property AdditionalData As New List(Of String)
    End Class

    ''' <summary>
    ''' Lo que el archivo de licencias concede para una ejecución (ResponseStore.CreateIResponseGranted).
    ''' </summary>
    Public Class LicenseCheckExecuteVersionInfo
        Public Property ExpireDate As String
        Public Property LicenseType As String
        Public Property ProductMode As String
        Public Property AdditionalData As New List(Of String)
    End Class
End Namespace

Namespace Global.Lorvivex.LicenseManagementSystem.Misc.Main
    Public Class LicenseFile
        Implements ILicenseFile

        ''' <summary>Modalidades en orden creciente: su posición + 1 es el IdMode.</summary>
        Private Shared ReadOnly _ProductModes As String() = {"LITE", "STANDARD", "PRO", "FULL", "ULTIMATE"}

        Public Property RootNode As New LicenseFileRootNode Implements ILicenseFile.RootNode
        Public Property DataNodes As New List(Of LicenseFileDataNode) Implements ILicenseFile.DataNodes

        Public Function CheckIdUnique(ByVal IdUniqueComputer As String) As Boolean Implements ILicenseFile.CheckIdUnique
            Return RootNode IsNot Nothing AndAlso String.Equals(RootNode.UniqueIdComputer, IdUniqueComputer, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function CheckForExecuteVersion(ByVal ProductName As String, ByVal MayorVersion As Integer, ByVal IdProductMode As Integer) As LicenseCheckExecuteVersionInfo Implements ILicenseFile.CheckForExecuteVersion
            Dim nodes = DataNodes.Where(Function(f) f.ProgramName IsNot Nothing AndAlso f.ProgramName.Trim().ToUpper() = ProductName.Trim().ToUpper() AndAlso
                                                   f.MayorVersion = MayorVersion AndAlso
                                                   (Not f.CaducityDate.HasValue OrElse f.CaducityDate.Value > DateTime.Now) AndAlso
                                                   ModeId(f.ProductMode) >= IdProductMode).ToList()
            If nodes.Count = 0 Then
                Return Nothing
            End If
            Dim best = nodes.OrderByDescending(Function(f) ModeId(f.ProductMode)).First()
            Dim expire As DateTime = If(nodes.Any(Function(f) Not f.CaducityDate.HasValue), DateTime.MaxValue, nodes.Max(Function(f) f.CaducityDate.Value))
            Return New LicenseCheckExecuteVersionInfo With {
                .ExpireDate = expire.ToString(),
                .LicenseType = best.LicenseTypeName,
                .ProductMode = best.ProductMode,
                .AdditionalData = If(best.AdditionalData, New List(Of String))}
        End Function

        Public Function ChekForUpdateVersion(ByVal ProductName As String, ByVal MayorVersion As Integer, ByVal IdProductMode As Integer) As Boolean Implements ILicenseFile.ChekForUpdateVersion
            Return CheckForExecuteVersion(ProductName, MayorVersion, IdProductMode) IsNot Nothing
        End Function

        Private Shared Function ModeId(ByVal ProductMode As String) As Integer
            If ProductMode Is Nothing Then
                Return 0
            End If
            Return Array.IndexOf(_ProductModes, ProductMode.Trim().ToUpper()) + 1
        End Function
    End Class

    ''' <summary>
    ''' El archivo de licencias no se pudo leer: falta, está dañado o no se descifra con la clave del agente.
    ''' </summary>
    Public Class SerializationLicenseFileProblemException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
