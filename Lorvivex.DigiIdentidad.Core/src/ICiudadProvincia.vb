''' <summary>
''' A town and its province. CiudadProvincia is the class behind it.
''' </summary>
<System.Runtime.InteropServices.Guid("7C4EEC12-4408-4F6C-A9AC-AEAF45195F2B")>
Public Interface ICiudadProvincia

    Property Nombre As String
    Property Provincia As String
    Function CompareTo(obj As Object) As Integer

End Interface
