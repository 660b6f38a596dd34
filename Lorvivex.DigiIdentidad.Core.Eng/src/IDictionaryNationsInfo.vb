' Declares nation records that hold a name, a trigram and a nationality, all supplied together to
' CreateNation. The records can be looked up by nation name or by trigram and are returned as an
' INation array or a generic list.
Imports System.Runtime.InteropServices

<Guid("D0090B61-6BFE-4DBA-93B8-CF829C48C8D9")> _
Public Interface IDictionaryNationsInfo

        Function GetNationsArray() As Eng.INation()

        Sub Save()
        Sub SaveAs(ByVal Path As String)

        Sub CreateNation(ByVal Nation As String, ByVal Trigram As String, ByVal nationality As String)

        Function GetTrigram(ByVal Nation As String) As String

        Function GetNationality(ByVal Nation As String) As String
        Function GetNationalityFromTrigram(ByVal Trigram As String) As String
        Function GetNationName(ByVal Trigram As String) As String

        Function GetNationsList() As List(Of Nation)

        Sub ForceLoad()


    End Interface
