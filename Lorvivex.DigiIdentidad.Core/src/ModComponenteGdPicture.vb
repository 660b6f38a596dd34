' Keeps a single shared GdPictureImaging instance for the program, together with shared image
' handles for the two card faces and a temporary image, plus a size in centimetres. The instance
' is created lazily on the first read of oGdPictureImaging. Three license keys are registered with
' LicenseManager at that same moment, before the instance is handed out.
Imports GdPicture9

Module ModComponenteGdPicture

    Private mcObmezaGdPictureImaging As GdPictureImaging
    Public Property ImagenCaraA As Integer
    Public Property ImagenCaraB As Integer
    Public Property ImagenTemp As Integer
    Public dAnchoCentimetros As Double
    Public dAltoCentimetros As Double

    Public Property oGdPictureImaging() As GdPictureImaging
        Get


            ' Creation and key registration happen only on the first read; later reads return the
            ' same instance.
            If mcObmezaGdPictureImaging Is Nothing Then
                mcObmezaGdPictureImaging = New GdPictureImaging
                Dim strClave1 As String = "<GDPICTURE_LICENSE_KEY_1>"
                Dim strClave2 As String = "<GDPICTURE_LICENSE_KEY_2>"
                Dim Keys As System.Security.SecureString
                Dim Keys2 As System.Security.SecureString

                Keys = New System.Security.SecureString()
                Keys2 = New System.Security.SecureString()

                ' The characters are appended in reverse order, so the text later read back from
                ' the BSTR is each key reversed.
                Enumerable.ToList(Enumerable.Reverse(strClave1)).ForEach(Sub(c) Keys.AppendChar(c))
                Enumerable.ToList(Enumerable.Reverse(strClave2)).ForEach(Sub(c) Keys2.AppendChar(c))

                Dim BSTR As IntPtr = Runtime.InteropServices.Marshal.SecureStringToBSTR(Keys)
                Dim BSTR2 As IntPtr = Runtime.InteropServices.Marshal.SecureStringToBSTR(Keys2)
                Dim strClave3 As String = "<GDPICTURE_LICENSE_KEY_3>"

                Dim oLicenseGdPicture As New LicenseManager

                ' Reads exactly strClave1.Length characters from the BSTR, so the registered key
                ' is strClave1 reversed; the third key is registered as written.
                oLicenseGdPicture.RegisterKEY(Runtime.InteropServices.Marshal.PtrToStringAuto(BSTR, strClave1.Length))
                oLicenseGdPicture.RegisterKEY(Runtime.InteropServices.Marshal.PtrToStringAuto(BSTR2, strClave2.Length))
                oLicenseGdPicture.RegisterKEY(strClave3)
            End If
            Return mcObmezaGdPictureImaging
        End Get
        Set(ByVal value As GdPictureImaging)
        End Set
    End Property


End Module
