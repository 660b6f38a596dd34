' Prunes the current user's global spelling dictionary list in the registry, keeping only paths
' whose files still exist and writing the filtered array back; nothing happens when the key or
' value is missing.
Imports Microsoft.Win32

Public Class CleanSpellCheckDiccionary

    Public Shared Sub Clean()
        Dim key As String = "SOFTWARE\Microsoft\Spelling\Dictionaries"
        Using RKey As RegistryKey = Registry.CurrentUser.OpenSubKey(key, True)
        If Not IsNothing(RKey) Then
            Dim Value() As String = RKey.GetValue("_GLOBAL_")
            If Not IsNothing(Value) Then
                Dim NewValue As New List(Of String)
                For Each s As String In Value
                    If IO.File.Exists(s) Then NewValue.Add(s)
                Next
                RKey.SetValue("_GLOBAL_", NewValue.ToArray)
            End If
        End If
        End Using
    End Sub
End Class
