' Collects Win32 interop declarations for a few jobs: sending data to another window with
' WM_COPYDATA, reading INI files, querying registry values and finding windows by class or title.
' COPYDATASTRUCT is the block passed by reference as lParam to the message functions.
' SS_NOTIFY_AUTOCONNECT is a fixed-layout record holding a mode and two 255-byte name buffers.
Imports System.Runtime.InteropServices
Imports System.Text

Public Class ScanDllImport
    ''' <summary>
    ''' WM_COPYDATA is the standard window message for passing a block of data to another window.
    ''' </summary>
    Public Const WM_COPYDATA As Int32 = &H4A

    ''' <summary>
    ''' cbData holds the byte count of the data that lpData points to.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Dim dwData As Integer
        Dim cbData As Integer
        Dim lpData As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Public Structure SS_NOTIFY_AUTOCONNECT
        Dim Mode As Integer
        ''' <summary>
        ''' ByValArray with SizeConst 255 means that, when the structure is marshalled, each array
        ''' must hold exactly 255 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Dim AppName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Dim ExeName() As Byte
    End Structure

    <DllImport("user32.dll")>
    Public Shared Function SendMessage _
        (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As UInteger, ByRef lParam As COPYDATASTRUCT) As UInteger
    End Function
    <DllImport("user32.dll")>
    Public Shared Function PostMessageA _
        (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As UInteger, ByRef lParam As COPYDATASTRUCT) As Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SendNotifyMessageA _
    (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As Boolean
    End Function

    ''' <summary>
    ''' Copies up to nSize characters into the StringBuilder and returns how many were copied.
    ''' lpDefault is used when the key is absent.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Returns nDefault when the key is missing.
    ''' </summary>
    Public Declare Function GetPrivateProfileInt Lib "kernel32.dll" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    Public Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueEx" _
   (ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal lpReserved As Integer,
    ByRef lpType As Integer, ByVal lpData As StringBuilder, ByRef lpcbData As Integer) As Integer

    ''' <summary>
    ''' &amp;H80000002 is the Windows API's predefined HKEY_LOCAL_MACHINE handle, for use as hKey in
    ''' RegQueryValueEx.
    ''' </summary>
    Private Shared HKEY_LOCAL_MACHINE As IntPtr = New IntPtr(&H80000002)
    ''' <summary>
    ''' The names are passed in only (LPTStr): Mono cannot pass Nothing (the window name here) as a
    ''' VB by-reference string.
    ''' </summary>
    Public Declare Auto Function FindWindow Lib "user32.dll" Alias "FindWindow" (<MarshalAs(UnmanagedType.LPTStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpWindowName As String) As IntPtr

End Class
