''' <summary>
''' A country of the countries dictionary. Pais is the class behind it.
''' </summary>
<System.Runtime.InteropServices.Guid("68BF8116-DEE8-4FF1-9450-038407CBD1B3")>
Public Interface IPais

    Property Nombre As String
    Property Nacionalidad As String
    Property Trigrama As String
    Function CompareTo(obj As Object) As Integer

End Interface
