Imports System.Runtime.InteropServices
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces

''' <summary>
''' The CMC-7 reader. Every read first asks the licence agent whether this machine may use the
''' feature; without that right the read returns an error and the image is not touched.
''' </summary>
<ComVisible(True)>
<ProgId("Lorvivex.CMC7Reader.LectorCMC7")>
Public Class LectorCMC7
    Implements ICMC7Reader

    ''' <summary>
    ''' Product, versions and mode under which the licence agent knows the feature.
    ''' </summary>
    Private Const NombreProducto As String = "CMC7Reader"
    Private Const VersionId As Integer = 1
    Private Const VersionMayor As Integer = 1
    Private Const ModoId As Integer = 2
    ''' <summary>
    ''' A whole cheque is read in its lower quarter, where the code line is printed.
    ''' </summary>
    Private Const FraccionBandaInferior As Integer = 4

    Private ReadOnly _PicImaging As New GdPicture9.GdPictureImaging

    Public Property PatternFilePath As String Implements ICMC7Reader.PatternFilePath

    Public Sub ConfigureSpecialCharacter(Symbol As EnumCMC7, Text As String) Implements ICMC7Reader.ConfigureSpecialCharacter
        ConfiguracionMostrarCaracteres(Symbol) = Text
    End Sub

    Public Function ReadCMC7(ImageID As Integer) As ICMC7Read Implements ICMC7Reader.ReadCMC7
        Return Leer(ImageID, False)
    End Function

    Public Function ReadCMC7FromPartialImage(ImageID As Integer) As ICMC7Read Implements ICMC7Reader.ReadCMC7FromPartialImage
        Return Leer(ImageID, True)
    End Function

    ''' <summary>
    ''' Asks the agent, without contacting the server, whether the licence file grants the feature.
    ''' </summary>
    Public Function CheckLicense() As Boolean Implements ICMC7Reader.CheckLicense
        Dim Peticion() As String = {NombreProducto, VersionMayor.ToString}
        Return PreguntarAlAgente("HaveIRight", Peticion)
    End Function

    ''' <summary>
    ''' Asks the agent to obtain the licence for the feature from the licence server.
    ''' </summary>
    Public Function AskLicense() As Boolean Implements ICMC7Reader.AskLicense
        Dim Peticion() As String = {NombreProducto, VersionId.ToString, VersionMayor.ToString, ModoId.ToString}
        Return PreguntarAlAgente("CanIRun", Peticion)
    End Function

    Private Function PreguntarAlAgente(Funcion As String, Peticion() As String) As Boolean
        Dim Agente As New Lorvivex.LicenseManagementSystem.ZaldaRen.Main.Agent()
        Dim Respuesta As IResponse = Agente.InvokeFunction(Funcion, Peticion)
        Return Respuesta.Code = EnumResponseCode.Granted AndAlso Respuesta.Response
    End Function

    Private Function Leer(ImageID As Integer, ImagenParcial As Boolean) As ICMC7Read
        Try
            If Not CheckLicense() Then
                Return New LecturaCMC7("La lectura CMC7 no está activada en la licencia de este equipo")
            End If
            Return LeerLinea(ImageID, ImagenParcial)
        Catch ex As Exception
            Return New LecturaCMC7(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The read itself, once the licence is granted. A strip is read as it is; of a whole
    ''' cheque only the lower quarter is read, from a copy.
    ''' </summary>
    Friend Function LeerLinea(ImageID As Integer, ImagenParcial As Boolean) As LecturaCMC7
        Dim patrones As PatronesCMC7 = PatronesCMC7.Cargar(PatternFilePath)
        Dim imagenLinea As Integer = ImageID
        If Not ImagenParcial Then
            Dim alto As Integer = _PicImaging.GetHeight(ImageID)
            imagenLinea = _PicImaging.CreateClonedGdPictureImageArea(ImageID, 0, alto - alto \ FraccionBandaInferior,
                                                                     _PicImaging.GetWidth(ImageID), alto \ FraccionBandaInferior)
        End If
        Try
            Dim cajas As List(Of DelimitacionDeCaracter) = New DelimitadorDeCaracteres(_PicImaging, imagenLinea).Delimitar()
            Dim reconocedor As New ReconocedorDeCaracteres(_PicImaging, patrones)
            Dim simbolos As New List(Of EnumCMC7)
            Dim confianzas As New List(Of Double)
            For Each caja In cajas
                Dim confianza As Double
                simbolos.Add(reconocedor.Reconocer(caja, confianza))
                confianzas.Add(confianza)
            Next
            Return New LecturaCMC7(simbolos, confianzas)
        Finally
            If imagenLinea <> ImageID Then _PicImaging.ReleaseGdPictureImage(imagenLinea)
        End Try
    End Function
End Class
