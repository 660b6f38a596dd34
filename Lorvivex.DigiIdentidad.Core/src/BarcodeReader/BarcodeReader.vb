Imports System.Runtime.InteropServices
Imports Lorvivex.BarcodeReader.Interfaces
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces

Namespace Global.Lorvivex.BarcodeReader

    ''' <summary>
    ''' The barcode reader: decodes through the ZXing.Net package. The engine creates it through
    ''' BarcodeReaderFactory or, failing that, by its ProgId.
    ''' </summary>
    <Guid("B28A9728-932A-4E01-A9FF-9CCD9B55E6FD"), ProgId("Lorvivex.BarcodeReader.BarcodeReader"), ComVisible(True)>
    Public Class BarcodeReader
        Implements IBarCodeReader

        ' How the licence agent knows this feature.
        Private Const NombreProducto As String = "BarcodeReader"
        Private Const IdVersion As Integer = 1
        Private Const VersionMayor As Integer = 1
        Private Const IdModo As Integer = 2

        Private _Zona As Rectangle = Rectangle.Empty
        Private ReadOnly _Desactivados As New List(Of EnumBarcode1DFormat)

        Public Property ScanMode As EnumScanMode = EnumScanMode.FastWithoutZone Implements IBarCodeReader.ScanMode

        ''' <summary>
        ''' Forgets the zone of the last scan, so the next one reads the whole image.
        ''' </summary>
        Public Sub ResetCoords() Implements IBarCodeReader.ResetCoords
            _Zona = Rectangle.Empty
        End Sub

        Public Sub Disable1DBarcodeSubtype(ByVal Formato As EnumBarcode1DFormat) Implements IBarCodeReader.Disable1DBarcodeSubtype
            If Not _Desactivados.Contains(Formato) Then _Desactivados.Add(Formato)
        End Sub

        Public Function scan(ByVal ImageID As Integer, ByVal Tipo As EnumBarcodeType) As List(Of IBarcodeResponse) Implements IBarCodeReader.scan
            If Not CheckLicense() Then
                Return New List(Of IBarcodeResponse) From {New BarcodeResponse(String.Empty, True, "No dispone de licencia para la lectura de códigos de barras")}
            End If
            Return Leer(ImageID, Tipo)
        End Function

        ''' <summary>
        ''' The zone, in pixels, is kept until ResetCoords; it is used when ScanMode is FastWithZone.
        ''' </summary>
        Public Function scan(ByVal ImageID As Integer, ByVal Tipo As EnumBarcodeType, ByVal Izda As Integer, ByVal Arriba As Integer, ByVal Ancho As Integer, ByVal Alto As Integer) As List(Of IBarcodeResponse) Implements IBarCodeReader.scan
            _Zona = New Rectangle(Izda, Arriba, Ancho, Alto)
            Return scan(ImageID, Tipo)
        End Function

        ''' <summary>
        ''' Asks the licence agent whether this machine holds the barcode reading licence.
        ''' </summary>
        Public Function CheckLicense() As Boolean Implements IBarCodeReader.CheckLicense
            Return PreguntarAlAgente("HaveIRight", {NombreProducto, VersionMayor.ToString})
        End Function

        ''' <summary>
        ''' Asks the licence agent for the barcode reading licence (the agent may ask the user).
        ''' </summary>
        Public Function AskLicense() As Boolean Implements IBarCodeReader.AskLicense
            Return PreguntarAlAgente("CanIRun", {NombreProducto, IdVersion.ToString, VersionMayor.ToString, IdModo.ToString})
        End Function

        ''' <summary>
        ''' An agent that cannot be reached or fails answers no.
        ''' </summary>
        Private Function PreguntarAlAgente(ByVal Funcion As String, ByVal Parametros As String()) As Boolean
            Try
                Dim respuesta As IResponse = New Global.Lorvivex.LicenseManagementSystem.ZaldaRen.Main.Agent().InvokeFunction(Funcion, Parametros)
                Return respuesta IsNot Nothing AndAlso respuesta.Code = EnumResponseCode.Granted AndAlso respuesta.Response
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads the image behind the handle, or the part of it in the zone when ScanMode is
        ''' FastWithZone; one response a code found, none when nothing is read.
        ''' </summary>
        Friend Function Leer(ByVal ImageID As Integer, ByVal Tipo As EnumBarcodeType) As List(Of IBarcodeResponse)
            Dim imagen As Bitmap = Global.Lorvivex.DigiIdentidad.Core.ModComponenteGdPicture.oGdPictureImaging.GetBitmapFromGdPictureImage(ImageID)
            If imagen Is Nothing Then
                Return New List(Of IBarcodeResponse) From {New BarcodeResponse(String.Empty, True, "No se ha podido obtener la imagen " & ImageID)}
            End If
            Dim zona As Rectangle = Rectangle.Intersect(_Zona, New Rectangle(0, 0, imagen.Width, imagen.Height))
            If ScanMode = EnumScanMode.FastWithZone AndAlso zona.Width > 0 AndAlso zona.Height > 0 Then
                Using recorte As Bitmap = imagen.Clone(zona, imagen.PixelFormat)
                    Return Leer(recorte, Tipo)
                End Using
            End If
            Return Leer(imagen, Tipo)
        End Function

        Friend Function Leer(ByVal imagen As Bitmap, ByVal Tipo As EnumBarcodeType) As List(Of IBarcodeResponse)
            Dim lector As New ZXing.BarcodeReader()
            lector.AutoRotate = True
            lector.Options.PossibleFormats = Formatos(Tipo)
            lector.Options.TryHarder = True
            lector.Options.UseCode39ExtendedMode = Not _Desactivados.Contains(EnumBarcode1DFormat.Enum_Barcode_1D_Format_CODE_39_EXTENDED)

            Dim respuestas As New List(Of IBarcodeResponse)
            Dim leidos As ZXing.Result() = lector.DecodeMultiple(imagen)
            If leidos IsNot Nothing Then
                For Each leido As ZXing.Result In leidos
                    respuestas.Add(New BarcodeResponse(leido.Text, False, String.Empty))
                Next
            End If
            Return respuestas
        End Function

        Private Function Formatos(ByVal Tipo As EnumBarcodeType) As List(Of ZXing.BarcodeFormat)
            Select Case Tipo
                Case EnumBarcodeType.Enum_BarcodeType_DataMatrix
                    Return New List(Of ZXing.BarcodeFormat) From {ZXing.BarcodeFormat.DATA_MATRIX}
                Case EnumBarcodeType.Enum_BarcodeType_PDF417
                    Return New List(Of ZXing.BarcodeFormat) From {ZXing.BarcodeFormat.PDF_417}
                Case EnumBarcodeType.Enum_BarcodeType_QRCode
                    Return New List(Of ZXing.BarcodeFormat) From {ZXing.BarcodeFormat.QR_CODE}
                Case Else
                    Return New List(Of ZXing.BarcodeFormat) From {ZXing.BarcodeFormat.CODE_39, ZXing.BarcodeFormat.CODE_93, ZXing.BarcodeFormat.CODE_128,
                        ZXing.BarcodeFormat.CODABAR, ZXing.BarcodeFormat.EAN_8, ZXing.BarcodeFormat.EAN_13, ZXing.BarcodeFormat.UPC_A,
                        ZXing.BarcodeFormat.UPC_E, ZXing.BarcodeFormat.ITF}
            End Select
        End Function

    End Class

    ''' <summary>
    ''' A code read, or a scan's error.
    ''' </summary>
    <Guid("F7269B1E-F54E-429E-B052-D829030EA727"), Serializable>
    Public Class BarcodeResponse
        Implements IBarcodeResponse

        Friend Sub New(ByVal Valor As String, ByVal HayError As Boolean, ByVal Mensaje As String)
            Value = Valor
            [Error] = HayError
            ErrorMessage = Mensaje
        End Sub

        Public ReadOnly Property Value As String Implements IBarcodeResponse.Value
        Public ReadOnly Property [Error] As Boolean Implements IBarcodeResponse.Error
        Public ReadOnly Property ErrorMessage As String Implements IBarcodeResponse.ErrorMessage
    End Class

End Namespace
