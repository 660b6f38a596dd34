' A COM view of one nation, with a name, a nationality, a trigram and an Object-typed CompareTo
' used for ordering.
Imports System.Runtime.InteropServices

<Guid("CB4EE62C-9868-4F30-A0FA-D8F65DD2A6C0")> _
Public Interface INation
    Property Name() As String
    Property Nationality() As String
    Property Trigram() As String
    Function CompareTo(ByVal obj As Object) As Integer

End Interface
