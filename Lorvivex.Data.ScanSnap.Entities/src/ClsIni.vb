Imports System.IO
Imports System.Reflection

''' <summary>
''' Wraps one INI file path. Most members use the ANSI Win32 profile functions, but the two
''' Existe methods read the file text directly and so follow different matching rules.
''' </summary>
Public Class ClsIni

#Region "Declares"


    ' Archivo INI
    Private _strIniFile As String

    ' **********************************************************
    ' * ----------------- Private declarations ---------------- *
    ' **********************************************************
    ' Buffer to receive the section list
    Private sBuffer As String
#End Region

#Region "Win32 API functions declarations"

    ' Retrieves the names of all sections in an initialization file
    Private Declare Ansi Function GetPrivateProfileSectionNames Lib "kernel32" Alias "GetPrivateProfileSectionNamesA" (ByVal lpszReturnBuffer As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ' Retrieves all the keys and values for the specified section of an initialization file.
    Private Declare Ansi Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ' Retrieves a string from the specified section in an initialization file.
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ' Copies a string into the specified section of an initialization file.
    ' The strings are passed in only (LPStr): Mono cannot pass Nothing as a VB by-reference string,
    ' and Nothing is how a key or section is deleted.
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
#End Region

    ' =========================================================
    ' Funcion: 	Cls_Ini (Constructor de la clase vacio)
    ' Tipo: 	Sub
    ' Return: 	
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' 			    
    ' =========================================================
    ' Class constructor
    Public Sub New()

    End Sub


    ' Funcio que passa un TEXT (strVal) a BOOLEAN
    ' o bé si NO el pot passar retorna un False per defecte
    Public Function BoolFromStr_Base(ByVal strValor As String) As Boolean
        Dim bRes As Boolean = False

        ' Nothing yields False instead of throwing.
        If strValor Is Nothing Then  Return False
        
        ' Case is ignored but surrounding spaces are not, so " 1" falls to Case Else. False
        ' cannot tell "no" apart from unrecognised text.
        Select Case ( strValor.ToLower )
            Case "1","-1","true","verdadero","si","sí": bRes = true
            Case "0","false","falso","no": bRes = False
            Case Else:  bRes = False
        End Select
        Return bRes
    End Function

    ' Funcio donde  Li passes un  BOOLEAN i et el retorna amb CHAR
    ' Si el valor no és vàlid response  '0'.
    Public Function StrFromBool_Base( ByVal bValor as Boolean) as String
        ' Writes "1" or "0", both of which BoolFromStr_Base reads back, so values round-trip.
        if bValor = True then
            Return "1"
        Else
            Return "0"
        End if
    End Function

    ''' <summary>
    ''' The path is stored unchecked. For a path without folders, the profile functions look in
    ''' the Windows directory while StreamReader uses the current directory, so the two kinds of
    ''' methods can read different files.
    ''' </summary>
    Public Sub New(ByVal sIniFile As String)
        _strIniFile = sIniFile
    End Sub

    Public ReadOnly Property Path_Base() As String
        Get
            Return _strIniFile
        End Get
    End Property

    Public ReadOnly Property Exists_Base() As Boolean
        Get
            ' Returns False for Nothing or an inaccessible path rather than throwing.
            Return File.Exists(_strIniFile)
        End Get
    End Property

    ' =========================================================
    ' Funcio: 	ExisteEntrada
    ' Tipo: 	Function
    ' Return: 	Boolean
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' <sSeccion> 	String									Descripcion parametro
    ' <sEntrada> 	String									Descripcion parametro
    ' =========================================================
    ' Comprobaci«ø de que existe una entrada
    Public Function ExisteEntrada_Base(ByVal sSection As String, ByVal sEntry As String) As Boolean
        Dim bRet As Boolean = False
        ' Reads with the system ANSI code page to match the "A" API functions. This throws if
        ' the file is missing, whereas ReadEntry_Base then returns the default.
        Dim iniFile As New StreamReader(_strIniFile, System.Text.Encoding.Default())

        Dim bSeccion As Boolean = False

        Using iniFile
            ' Peek is -1 at end of file, so an empty file returns False.
            While (0 <= iniFile.Peek)
                Dim value As String = iniFile.ReadLine()

                ' busco la seccion
                If (value.Trim() = ("[" + (sSection + "]"))) Then
                    ' The header must equal "[" + sSection + "]" after trimming, compared
                    ' case-sensitively. The profile functions ignore case, so "[Main]" and
                    ' "main" can give different answers here and in ReadEntry_Base.
                    bSeccion = True
                Else
                    ' busco otro seccion
                    If ((value.Trim().StartsWith("[") _
                                And value.Trim().EndsWith("]"))) Then
                        ' Any other header ends the matching area. A repeat of the same
                        ' section header later in the file turns matching back on.
                        bSeccion = False
                    Else
                        ' compruebo entrada
                        If ((bSeccion _
                                    AndAlso ((value.IndexOf("=") _
                                            <> -1) _
                                    AndAlso (value.Substring(0, value.IndexOf("=")) = sEntry)))) Then
                            ' 	Secci«ø3n Ini.
                            ' Retorna encontrado.
                            bRet = True
                            ' The key is the text before the first "=", untrimmed and
                            ' case-sensitive, so "Key = 1" does not match "Key". The search
                            ' stops at the first hit.
                            Exit While
                        End If
                    End If
                End If
            End While
        End Using
        ' 	Secci«ø3n Ini.
        ' Retorna encontrado.
        Return bRet
    End Function

    ' =========================================================
    ' Funcio: 	ExisteSeccion
    ' Tipo: 	Function
    ' Return: 	Boolean
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' <sSeccion> 	String									Descripcion parametro
    ' =========================================================
    ' Comprobaci«ø de que existe una secci«ø3n
    Public Function ExisteSeccion(ByVal sSection As String) As Boolean
        Dim bRet As Boolean = False
        Dim iniFile As New StreamReader(_strIniFile, System.Text.Encoding.Default())

        Using iniFile
            While (0 <= iniFile.Peek)
                ' The line is trimmed before comparison; case still matters.
                Dim value As String = iniFile.ReadLine().Trim()
                ' Secci«ø3n del Ini.
                ' Buscando una cadena entre corchetes.
                If (value = ("[" + (sSection + "]"))) Then
                    ' Retorna encontrado.
                    bRet = True
                    Exit While
                End If
            End While
        End Using
        Return bRet
    End Function

    ' =========================================================
    ' Funcio: 	DeleteKey
    ' Tipo: 	Sub
    ' Return: 	
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' <sSection> 	String								= 	Descripcion parametro
    ' <sKey> 	    String								= 	Descripcion parametro
    ' =========================================================
    ' Elimina una entrada del Ini
    Public Sub DeleteKey_Base(ByVal sSection As String, Optional ByVal sKey As String = "")
        Dim vSection As String = Nothing
        Dim vKey As String = Nothing
        ' Len is 0 for both "" and Nothing, so omitting sKey removes the entire section, not a
        ' key.
        If (Len(sKey) = 0) Then
            ' A Nothing key name makes the API delete the whole section.
            WritePrivateProfileString(sSection, _
                        vSection, _
                        vKey, _
                        _strIniFile)
            Return
        End If

        ' A Nothing value makes the API delete only this key.
        WritePrivateProfileString(sSection, _
                    sKey, _
                    vKey, _
                    _strIniFile)
    End Sub


    ' =========================================================
    ' Funcio: 	DeleteSection
    ' Tipo: 	Sub
    ' Return: 	
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' <sSection> 	String									Descripcion parametro
    ' =========================================================
    ' Elimina una sección del Ini
    Public Sub DeleteSection_Base(ByVal sSection As String)
        Dim vSection As String = Nothing
        Dim vKey As String = Nothing

        WritePrivateProfileString(sSection, _
                    vSection, _
                    vKey, _
                    _strIniFile)
    End Sub

    ' =========================================================
    ' Funcio: 	ReadEntry
    ' Tipo: 	Function
    ' Return: 	String
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' <sSection> 	String									Descripcion parametro
    ' <sKeyname> 	String									Descripcion parametro
    ' <sDefault> 	String								= 	Descripcion parametro
    ' =========================================================
    ' Lee una entrada del Ini
    Public Function ReadEntry_Base(ByVal sSection As String, ByVal sKeyName As String, Optional ByVal sDefault As String = "") As String
        ' With a 255-char buffer, the API truncates longer values, so at most 254 characters
        ' come back.
        Dim sTemp = New String(ControlChars.NullChar, 255)
        Dim iLen As Integer = GetPrivateProfileString(sSection, sKeyName, sDefault, sTemp, Len(sTemp), _strIniFile)

        ' Zero means an empty value, or a missing key with an empty default. A key that is
        ' present with an empty value therefore also returns sDefault.
        If (iLen = 0) Then
            ReadEntry_Base = sDefault
        Else
            ' Left drops the unused null padding.
            ReadEntry_Base = Left(sTemp, iLen)
        End If
    End Function

    ' =========================================================
    ' Funcio: 	WriteEntry
    ' Tipo: 	Sub
    ' Return: 	
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' <sSection> 	String									Descripcion parametro
    ' <sKeyname> 	String									Descripcion parametro
    ' <sValue> 	    String									Descripcion parametro
    ' =========================================================
    ' Escribe un parámetro en una sección del Ini
    ' Escribe un valor a la clave
    Public Sub WriteEntry_Base(ByVal sSection As String, ByVal sKeyName As String, ByVal sValue As String)
        ' A Nothing sValue deletes the key; otherwise the API creates the file, section and
        ' key as needed.
        Call WritePrivateProfileString(sSection, sKeyName, sValue, _strIniFile)
    End Sub


    ' =========================================================
    ' Funcio: 	ReadSection
    ' Tipo: 	Function
    ' Return: 	String()
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' <sSection> 	String									Descripcion parametro
    ' =========================================================
    ' Lee todas las entradas de una sección. Peaso una sección vacio
    Public Function ReadSection_Base(ByVal sSection As String) As String()
        ' Declare the array to return
        Dim vData(0) As String
        ' The array is dimensioned to contain only one element

        ' Retrieve the entries in the section
        sBuffer = New String(ControlChars.NullChar, Short.MaxValue)
        ' The buffer holds 32767 chars, and longer section data is cut. Data arrives as
        ' "a=1\0b=2\0\0", and the count excludes only the final null, so Chars - 1 drops the
        ' null after the last entry.
        Dim Chars As Integer = GetPrivateProfileSection(sSection, sBuffer, _
                                  sBuffer.Length, _strIniFile)
        ' A missing or empty section skips this block and returns a one-element array holding
        ' Nothing.
        If Chars > 0 Then
            ' Trim the buffer
            sBuffer = sBuffer.Substring(0, Chars - 1).TrimEnd()

            'Separa la información del archivo Ini en dos elementos, key y valor.
            vData = sBuffer.Split(ControlChars.NullChar, "="c)
        End If
        ' The result is flat: "a=1\0b=2" becomes {"a","1","b","2"}, with keys at even and
        ' values at odd indices. A value containing "=" shifts every later pair.
        Return vData
    End Function

    ' =========================================================
    ' Funcio: 	ReadSections
    ' Tipo: 	Function
    ' Return: 	String()
    ' Nombre	Tipo	Lista Optional Byref/Byval	Descripción
    ' =========================================================
    ' Lee lista de todas las seccions
    Public Function ReadSections() As String()
        ' Declare the array to return
        Dim vData(0) As String
        ' The array is dimensioned to contain only one element

        ' Retrieve the entries in the section
        sBuffer = New String(ControlChars.NullChar, Short.MaxValue)
        ' Names arrive as "A\0B\0\0" with a count of 4; Substring(0, 3) gives "A\0B" and Split
        ' gives {"A","B"}.
        Dim Chars As Integer = GetPrivateProfileSectionNames(sBuffer, _
                                  sBuffer.Length, _strIniFile)
        If Chars > 0 Then
            ' Trim the buffer
            sBuffer = sBuffer.Substring(0, Chars - 1).TrimEnd()
            ' Divide the section entries in an array
            ' and return it to the calling code
            vData = sBuffer.Split(ControlChars.NullChar)
        End If
        ' With no sections or no file, the result is {Nothing}, not an empty array.
        Return vData
    End Function


    ' =========================================================
    ' Funcio: 	AppPath_Base
    ' Tipo: 	Function
    ' Return: 	String
    ' Nombre	    Tipo	Lista Optional Byref/Byval	    Descripción
    ' <bBackSlash> 	Boolean								 = 	Descripcion parametro
    ' =========================================================
    ' Retorna el directori on està instalada l'aplicació
    Public Function AppPath_Base(Optional ByVal backSlash As Boolean = False _
                    ) As String
        ' GetCallingAssembly gives the assembly that called this method, so the folder is that
        ' caller's, not necessarily this library's or the executable's.
        Dim strDir As String = Path.GetDirectoryName(Assembly.GetCallingAssembly.Location)
        If backSlash Then
            strDir += "\"
        End If

        Return strDir
    End Function

End Class
