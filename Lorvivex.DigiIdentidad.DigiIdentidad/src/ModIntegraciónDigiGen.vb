' Wraps late-bound access to an external COM scanning component. Two module-level objects are
' created by ProgID on first use and then reused by later calls. The helper functions read the
' component's version, image folder and per-ID record path through those objects. Each helper
' catches failures, shows the message and returns a fallback (an empty string or a fixed version
' string), so callers get a value instead of an exception. A separate routine strips characters
' unfit for file names.
Imports System.Windows
Imports System.Windows.MessageBox
Module ModIntegraciónDigiGen
    Private _COpc As Object
    Private _cDigigen As Object


    ''' <summary>
    ''' Created lazily on the first Get. If CreateObject fails, the message is shown and Nothing is
    ''' returned, and because the field stays Nothing the next Get tries again.
    ''' </summary>
    Public Property clsDigigen() As Object
        Get
            Try
                If _cDigigen Is Nothing Then _cDigigen = CreateObject("NtnDigiGen.ClsEscanDigiGen")
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            Return _cDigigen
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    Public Property clsopciones() As Object
        Get
            Try
                If _COpc Is Nothing Then _COpc = CreateObject("NtnDigiGen.ClsOpcDigiGen")
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            Return _COpc
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Any failure shows an update notice and yields the fallback string, including when the
    ''' options object could not be created and the late-bound call runs against Nothing.
    ''' </summary>
    Function NumVersionNtnDigiGen() As String
        Dim CNumV As String = "2-15-8"
        Try
            CNumV = clsopciones.GetNumVersionDigiGenNtn
        Catch ex As Exception
            MsgBox("Actualice DigiGen Pro desde inicio/programas/digigen/LiveUpdate" & vbCr & vbCr & "Podrá disfrutar de todas las ventajas de este Software.", vbInformation, "Actualice DigiGen")
            CNumV = "2-15-8"
        End Try
        Return CNumV
    End Function

    Function EsVersion_3_0_oSuperior() As Boolean
        ' Only the first character is read. With the fallback "2-15-8" it is 2, so the result is
        ' False.
        If Char.GetNumericValue(NumVersionNtnDigiGen()(0)) >= 3 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns "" when the late-bound call fails.
    ''' </summary>
    Function RutaExpedientesDigiGen() As String
        Dim CCarpeta As String = ""
        Try
            CCarpeta = clsopciones.GetCarpetaImagenesNtn
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message)
        End Try
        Return CCarpeta
    End Function


    ''' <summary>
    ''' The ID is passed with two empty strings and two True flags. On failure the caller receives
    ''' "".
    ''' </summary>
    Function ObtenerRutaExpediente(ByVal sDNI As String) As String
        Dim ruta As String = ""
        Try
            ruta = clsDigigen.ConstruirNombreNtn(sDNI, "", "", True, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return ruta
    End Function

    Function QUITARCARACTERESNOVALIDOSNOMBREFILES(ByVal cNombre As String) As String

        On Error GoTo L1

        Dim I As Integer
        Dim valor As Integer
        Dim CNuevo As String = ""

        For I = 1 To Len(cNombre)
            Dim cCaracter As String
            cCaracter = Mid$(cNombre, I, 1)
            Select Case cCaracter
                Case " ", "-", "_", ")", "(", "Ñ", "ñ", "Á", "É", "Í", "Ó", "-", "Ú", "á", "é", "í", "ó", "ú"
                    CNuevo = CNuevo + cCaracter
                Case ":", ",", ";", "?", "¿", "!"
                Case Else
                    valor = Asc(cCaracter)
                    ' And binds tighter than Or, so this rejects codes below 48, 58–64, 91–96 and
                    ' 123 upward, keeping only digits and ASCII letters. For "Pérez, J.?" the
                    ' result is "Pérez J": é is in the list above, "," and "?" are dropped above,
                    ' and "." (46) is dropped here.
                    If Not (valor < 48 Or valor >= 58 And valor <= 64 Or valor >= 91 And valor <= 96 Or valor >= 123) Then
                        CNuevo = CNuevo + cCaracter
                    End If
            End Select
        Next

        ' Caps the cleaned name at 100 characters.
        If Len(CNuevo) > 100 Then
            CNuevo = Left(CNuevo, 100)
        End If

L0:
        On Error GoTo 0
        QUITARCARACTERESNOVALIDOSNOMBREFILES = CNuevo
        Exit Function

' On any error the message is shown and execution resumes at L0, which returns whatever had been
' built so far.
L1:
        MsgBox("Error " & Err.Number & ": " & Err.Description, MsgBoxStyle.Critical, "FuncionesCadenas.QUITARCARACTERESNOIMPRIMIBLES")
        Resume L0
        Resume

    End Function

End Module
