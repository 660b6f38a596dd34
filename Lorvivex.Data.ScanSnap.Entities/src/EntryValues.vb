''' <summary>
''' Holds one INI-style entry as section, key and value strings; the constructor sets all three, and
''' each stays writable.
''' </summary>
Public Class EntryValues
    Public Sub New(ByVal pSection As String, ByVal pInikey As String, ByVal pInivalue As String)
        Section = pSection
        Inikey = pInikey
        IniValue = pInivalue
    End Sub
    Public Property Section As String
    Public Property Inikey As String
    Public Property IniValue As String
End Class
