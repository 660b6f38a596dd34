' Declares a COM dictionary of cities, each created together with a nation string. Entries can be
' looked up, listed as a collection or an array, deleted, and written with Save or SaveAs.
Imports System.Runtime.InteropServices

<Guid("0B07AE0B-70D0-4599-BED1-71C11864A0D7")> _
Public Interface IDictionaryCapitalCities

        Sub Save()
        Sub DeleteKey(ByVal Key As String)
        Function ExistCity(ByVal City As String) As Boolean
        Sub ForceLoad()
        Function ObtainNation(ByVal City As String) As String
        Function ObtainCityList() As ICollection(Of String)
        Function ObtainCityListArray() As String()
        Sub CreateNewCity(ByVal City As String, ByVal Nation As String)
        Sub SaveAs(Path As String)
    End Interface
