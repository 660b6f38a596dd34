''' <summary>
''' A city and its country. CiudadPais is the class behind it.
''' </summary>
<System.Runtime.InteropServices.Guid("A8D8ED48-78E4-428C-8AEF-7996A50A9A04")>
Public Interface ICiudadPais

    Property Ciudad As String
    Property Pais As String
    Function CompareTo(obj As Object) As Integer

End Interface
