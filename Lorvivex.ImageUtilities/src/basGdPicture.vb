' Lazily creates one shared GdPicture imaging object and registers three license keys the first
' time the property is read; later reads return the same instance.
Imports System.Security

Module basGdPicture

#Region " vars "
	Private mcNtnGdPictureImaging As GdPicture9.GdPictureImaging = Nothing
#End Region

#Region " public properties "
	Public ReadOnly Property oGdPictureImaging() As GdPicture9.GdPictureImaging
		Get
			If mcNtnGdPictureImaging Is Nothing Then
				Dim Key1 As String = "YOUR-GDPICTURE-LICENSE-KEY-1"
				Dim Key2 As String = "YOUR-GDPICTURE-LICENSE-KEY-2"
				Dim Key3 As String = "YOUR-GDPICTURE-LICENSE-KEY-3"
				Dim Key1Secured As New SecureString()
				Dim Key2Secured As New SecureString()
				' Characters are appended in reverse order, so the text later read back and
				' registered is each key reversed.
				Key1.Reverse.ToList.ForEach(Sub(c) Key1Secured.AppendChar(c))
				Key2.Reverse.ToList.ForEach(Sub(c) Key2Secured.AppendChar(c))
				Dim Key1Pointer As IntPtr = Runtime.InteropServices.Marshal.SecureStringToBSTR(Key1Secured)
				Dim Key2Pointer As IntPtr = Runtime.InteropServices.Marshal.SecureStringToBSTR(Key2Secured)
				mcNtnGdPictureImaging = New GdPicture9.GdPictureImaging()
				Dim myGlobalLicenseManager As New GdPicture9.LicenseManager()
				' The original key length bounds how many characters are read back from the BSTR.
				myGlobalLicenseManager.RegisterKEY(Runtime.InteropServices.Marshal.PtrToStringAuto(Key1Pointer, Key1.Length))
				myGlobalLicenseManager.RegisterKEY(Runtime.InteropServices.Marshal.PtrToStringAuto(Key2Pointer, Key2.Length))
				myGlobalLicenseManager.RegisterKEY(Key3)
			End If
			Return mcNtnGdPictureImaging
		End Get
	End Property
#End Region

End Module
