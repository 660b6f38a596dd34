Namespace Interfaces
    ''' <summary>
    ''' Respuesta del agente (Main.Response). Data y Value guardan las parejas clave/valor que
    ''' AddDataValue añade y GetDataValue devuelve.
    ''' </summary>
    Public Interface IResponse
        Property Response As Boolean
        Property Code As EnumResponseCode
        Property Reason As String
        Property Message As String
        Property AdditionalData As String
        Property ExpireDate As String
        Property LicenseType As EnumlicenseType
        Property ProductMode As EnumProductMode
        Property Data As String()
        Property Value As String()
        Sub AddDataValue(NewKey As String, NewValue As String)
        Function GetDataValue(index As Integer) As String()
        ReadOnly Property DataValuesCount As Integer
    End Interface
End Namespace
