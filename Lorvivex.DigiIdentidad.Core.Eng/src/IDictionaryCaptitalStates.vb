' Declares a COM dictionary that pairs cities with states and can be queried both ways: GetState
' returns one string for a city, and GetCities returns a list for a state. Entries are also
' offered as an enumerable or an array of ICapitalState.
Imports System.Runtime.InteropServices

<Guid("0F7226FA-480D-4CBB-B055-7396C395EC21")> _
Public Interface IDictionaryCaptitalStates
        Property CaptitalStates() As List(Of CapitalState)

        Sub Save()

        Sub CreateCaptitalState(ByVal City As String, ByVal State As String)
        Function GetState(ByVal CityName As String) As String

        Function GetCities(ByVal StateName As String) As List(Of String)

        Function ExistCity(ByVal City As String) As Boolean
        Sub ForceLoad()

        Sub SaveAs(ByVal Path As String)
        Function GetCapitalStatesList() As IEnumerable(Of Eng.ICapitalState)
        Function GetCapitalStatesArray() As Eng.ICapitalState()

    End Interface
