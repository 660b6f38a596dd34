' Maps each scanner company to relative image paths for the logo, the two quick-action icons and
' the document-position hints, and turns the entry for DeteccionImagenCorporativa.CurrentCompany
' into a WPF BitmapImage. The constructor fills the five dictionaries once. Each public getter
' passes one of them to ObtainFromDictionary, and only the two quick-action getters supply a
' generic fallback path.
Imports Lorvivex.DigiIdentidad.Core

Public Class FactoriaImagenCorporativa

    Private Property DicCompanyLogo As Dictionary(Of EnumCompany, String)

    Private Property DicImgRapidoProcesarDesdeEscaner As Dictionary(Of EnumCompany, String)

    Private Property DicimgRapidoDigitalizarSinProcesar As Dictionary(Of EnumCompany, String)

    Private Property DicbtnObtenerDesdeEscaner As Dictionary(Of EnumCompany, String)

    Private Property DicbtnDigitalizarDoc As Dictionary(Of EnumCompany, String)

    Sub New()
        DicCompanyLogo = New Dictionary(Of EnumCompany, String) From {
            {EnumCompany.Brother, "../Images/BrotherLogo.png"},
            {EnumCompany.Fujitsu, "../Images/Red Symbol 100mm.png"},
            {EnumCompany.FujitsuScanSnap, "../Images/ScanSnap.png"}}

        DicImgRapidoProcesarDesdeEscaner = New Dictionary(Of EnumCompany, String) From {
            {EnumCompany.Brother, "../Images/BrotherADS-2600_32x.png"},
            {EnumCompany.Fujitsu, "../Images/Fi6130-32px.png"},
            {EnumCompany.FujitsuScanSnap, "../Images/ScanSnapSV600.png"}}
        DicimgRapidoDigitalizarSinProcesar = New Dictionary(Of EnumCompany, String) From {
        {EnumCompany.Brother, "../Images/BrotherDS700.png"},
        {EnumCompany.Fujitsu, "../Images/Fi60SinTapa.png"},
        {EnumCompany.FujitsuScanSnap, "../Images/ScanSnapIX100.png"}}
        ' Fujitsu and FujitsuScanSnap use the same hint images here as in DicbtnDigitalizarDoc, so
        ' only Brother shows a different position hint per button.
        DicbtnObtenerDesdeEscaner = New Dictionary(Of EnumCompany, String) From {
            {EnumCompany.Brother, "../Images/ADS2500wPositionHint.png"},
            {EnumCompany.Fujitsu, "../Images/PosicionDocumentoEscanerADF1.png"},
            {EnumCompany.FujitsuScanSnap, "../Images/PosicionDocumentoIX500.png"}}
        DicbtnDigitalizarDoc = New Dictionary(Of EnumCompany, String) From {
                        {EnumCompany.Brother, "../Images/DS700PositionHint.png"},
        {EnumCompany.Fujitsu, "../Images/PosicionDocumentoEscanerADF1.png"},
        {EnumCompany.FujitsuScanSnap, "../Images/PosicionDocumentoIX500.png"}}

    End Sub
    ''' <summary>
    ''' If the current company has no entry, this returns the generic vertical-scanner icon instead
    ''' of Nothing.
    ''' </summary>
    Public Function GetImgRapidoProcesarDesdeEscaner() As System.Windows.Media.ImageSource
        Return ObtainFromDictionary(DicImgRapidoProcesarDesdeEscaner, "../Images/scanervertical_32px.png")
    End Function
    Public Function GetimgRapidoDigitalizarSinProcesar() As System.Windows.Media.ImageSource
        Return ObtainFromDictionary(DicimgRapidoDigitalizarSinProcesar, "../Images/flatbed.png")
    End Function


    ''' <summary>
    ''' There is no fallback here, so a company without a key gives Nothing and the caller must
    ''' handle that.
    ''' </summary>
    Public Function GetbtnObtenerDesdeEscaner() As System.Windows.Media.ImageSource
        Return ObtainFromDictionary(DicbtnObtenerDesdeEscaner)
    End Function
    Public Function GetbtnDigitalizarDoc() As System.Windows.Media.ImageSource
        Return ObtainFromDictionary(DicbtnDigitalizarDoc)
    End Function
    Public Function GetCompanyLogo() As System.Windows.Media.ImageSource
        Return ObtainFromDictionary(DicCompanyLogo)
    End Function
    ''' <summary>
    ''' CurrentCompany is read on every call, so a change of company is picked up without rebuilding
    ''' the factory. A company entry takes precedence over def, and def is used only when the key is
    ''' absent.
    ''' </summary>
    Public Function ObtainFromDictionary(ByVal dic As Dictionary(Of EnumCompany, String), Optional ByVal def As String = Nothing)
        If dic.ContainsKey(DeteccionImagenCorporativa.CurrentCompany) Then
            ' Each call creates a new BitmapImage from the relative Uri, so images are not cached
            ' between calls.
            Return New System.Windows.Media.Imaging.BitmapImage(New Uri(dic(DeteccionImagenCorporativa.CurrentCompany), UriKind.Relative))
        ElseIf Not IsNothing(def) Then
            Return New System.Windows.Media.Imaging.BitmapImage(New Uri(def, UriKind.Relative))
        Else
            Return Nothing
        End If
    End Function
End Class
