' Declares a COM correction dictionary in which each string key owns a list of corrections. A word
' can be resolved against the keys exactly, by nearest key, or by keys sharing its start or end,
' and changes are persisted with Save or SaveAs. Many queries come in two forms, a List and a
' String() array. The array form matters because generic collection types cannot be passed through
' COM.
Imports System.Runtime.InteropServices

<Guid("C18A0EE0-BECF-408B-88C8-EB8FAB427567")> _
Public Interface IGenericDictionary

        Function GetKeysArray() As String()
        Function GetCorrectionsArray(ByVal Key As String) As String()

        Function GetPosibleCorrectionsWithSameEndArray(ByVal Word As String) As String()
        Function GetPosibleCorrectionsWithSameStartsArray(ByVal Word As String) As String()
        Function GetPosibleCorrectionsArray(ByVal Word As String) As String()
        Function GetNearestKey(ByVal Word As String) As String

        Function GetPosibleListOfKeys(ByVal Word As String) As List(Of String)

        Sub Save()

        Sub SetSensibility(ByVal Sens As Integer)

        Sub CreateNewKey(ByVal Key As String)
        Sub DeleteKey(ByVal Key As String)
        ''' <summary>
        ''' Argument order differs here: the Right value comes first and NotRight second.
        ''' ExisteCorrection and DeleteCorrection instead take the Key first and the Correction
        ''' second.
        ''' </summary>
        Sub AddNewCorrection(ByVal Right As String, ByVal NotRight As String)
        Function ExisteCorrection(ByVal Key As String, ByVal Correction As String) As Boolean
        Sub DeleteCorrection(ByVal Key As String, ByVal Correction As String)

        Function GetListOfKeys() As ICollection(Of String)
        Function ExistsKey(ByVal Key As String) As Boolean
        Function GetCorrection(ByVal Word As String) As String

        Sub ForceLoad()
        Sub SaveAs(Path As String)

        Function GetListOfCorrections(ByVal Key As String) As List(Of String)
        Function GetPosibleCorrectionsWithSameStarts(ByVal Word As String) As List(Of String)
        Function GetFirstPosibleCorrectionsWithSameStarts(ByVal Word As String) As String
        Function GetPosibleCorrectionsWithSameEnds(ByVal Word As String) As List(Of String)
        Function GetFirstPosibleCorrectionsWithSameEnds(ByVal Word As String) As String

    End Interface
