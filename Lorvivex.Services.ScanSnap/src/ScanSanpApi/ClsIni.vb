Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Namespace ScanSanpApi
Partial Public Class ClsIni
#Region " Capa de datos "
    Dim ruta As String
    Private Declare Auto Function WritePrivateProfileString _
    Lib "kernel32.dll" (ByVal lpApplicationName As String, _
                        ByVal lpKeyName As String, _
                        ByVal lpString As String, _
                        ByVal lpFileName As String) As Integer

    Private Declare Auto Function GetPrivateProfileString _
    Lib "kernel32.dll" (ByVal lpAppName As String, _
                        ByVal lpKeyName As String, _
                        ByVal lpDefault As String, _
                        ByVal lpReturnedString As StringBuilder, _
                        ByVal nSize As Integer, _
                        ByVal lpFileName As String) As Integer

    Private Declare Auto Function GetPrivateProfileString _
    Lib "kernel32.dll" (ByVal lpAppName As String, _
                        ByVal lpKeyName As String, _
                        ByVal lpDefault As String, _
                        <Out()> ByVal lpReturnedString As Char(), _
                        ByVal nSize As Integer, _
                        ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Every read on this instance is sized at 32768 characters. A section list
    ''' longer than that is cut off by the API rather than causing an error.
    ''' </summary>
    Private ReadOnly buffer As StringBuilder = New StringBuilder(32768)
#End Region

#Region " Encapsulamiento "
    ''' <summary>
    ''' Creates an empty file if it is missing, so the path always exists after construction.
    ''' </summary>
    Public Sub New(ByVal Archivo As String)
        Dim fi As IO.FileInfo
        fi = New IO.FileInfo(Archivo)
        If Not fi.Exists Then
            fi.Create().Dispose()
        End If
        ' Keeps the full path because the profile functions look for a bare file name in the
        ' Windows directory, not the current folder.
        ruta = fi.FullName
    End Sub

#End Region

#Region "Secciones"
    Public Sub WriteSection_Base(ByVal strSeccion As String, ByVal strValores As String, Optional ByVal Archivo As String = "")
        If Not String.IsNullOrEmpty(Archivo) Then
            WritePrivateProfileString(strSeccion, String.Empty, strValores, Archivo)
        Else
            WritePrivateProfileString(strSeccion, String.Empty, strValores, ruta)
        End If
    End Sub

    Public Sub DeleteSection(ByVal strSeccion As String, Optional ByVal Archivo As String = "")
        If Not String.IsNullOrEmpty(Archivo) Then
            ' Passing Nothing as the key removes the whole section and all its keys.
            WritePrivateProfileString(strSeccion, Nothing, Nothing, Archivo)
        Else
            WritePrivateProfileString(strSeccion, Nothing, Nothing, ruta)
        End If
    End Sub

    Public Function ReadSection_Base(ByVal strSeccion As String, Optional ByVal Archivo As String = "") As String()
        Dim caracteres(buffer.Capacity - 1) As Char
        Dim copiados As Integer
        If Not String.IsNullOrEmpty(Archivo) Then
            ' A Nothing key asks the API for the key names in the section, separated by null
            ' characters.
            copiados = GetPrivateProfileString(strSeccion, Nothing, "", caracteres, caracteres.Length, Archivo)
        Else
            copiados = GetPrivateProfileString(strSeccion, Nothing, "", caracteres, caracteres.Length, ruta)
        End If
        Dim Temporal = New String(caracteres, 0, copiados).TrimEnd(Chr(0))
        ' Split keeps empty entries, so callers may receive empty strings.
        Return Temporal.Split(Chr(0))
    End Function
#End Region

End Class
End Namespace
