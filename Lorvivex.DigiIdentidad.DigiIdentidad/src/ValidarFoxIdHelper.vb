' Collects identity documents and sends their numbers to ValidarFoxIdNexo for verification.
' ProcesarLista copies each NumeroDocumento into ListNumeroDI and then calls
' VerificarNumeroDIMYAPP, so the documents must be added first.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Integracion.SVED.Nexo
Public Class ValidarFoxIdHelper


    Private _SVEDNexo As ValidarFoxIdNexo
    Private _ListDNI As List(Of IntnDocumentoIdentidad)

	''' <summary>
	''' Created on first read unless a caller has already set one.
	''' </summary>
	Public Property SVEDNexo As ValidarFoxIdNexo
		Get
			If _SVEDNexo Is Nothing Then
				_SVEDNexo = New ValidarFoxIdNexo
			End If
			Return _SVEDNexo
		End Get
		Set(ByVal value As ValidarFoxIdNexo)
			_SVEDNexo = value
		End Set
	End Property

	Public Sub New()
		_ListDNI = New List(Of IntnDocumentoIdentidad)
	End Sub

    Public Sub AnnadirDNI(ByVal strDNI As Core.ntnDocumentoIdentidad)
        _ListDNI.Add(strDNI)
    End Sub
    Public Sub AbirURLUSerSVEDMYAPP()
        SVEDNexo.AbirURLUSerSVEDMYAPP()
    End Sub

    Public Sub AbirSoloMYAPP()
        SVEDNexo.AbrirMyAPP()
    End Sub

	Public Sub ProcesarLista()

		Dim ListStrSD As New List(Of String)
		For Each strdni As ntnDocumentoIdentidad In _ListDNI
			ListStrSD.Add(strdni.NumeroDocumento)
		Next
		SVEDNexo.ListNumeroDI = ListStrSD
		SVEDNexo.VerificarNumeroDIMYAPP()
	End Sub


	''' <summary>
	''' The caller's list itself becomes the internal list, so later AnnadirDNI calls add to it.
	''' </summary>
	Public Sub ProcesarLista(ByVal listDNiExt As List(Of IntnDocumentoIdentidad))

		_ListDNI = listDNiExt

		Me.ProcesarLista()

	End Sub

	''' <summary>
	''' Refreshes the front and back image paths of each document the repository finds by number;
	''' other documents keep theirs.
	''' </summary>
	Private Sub RecalcularRutaProcesada()
		Dim repo = FactoriaRepositorio.InstanciarRepositorioSegunOpciones()

		For Each iDni In _ListDNI
			If repo.ExisteObtenDI(iDni.NumeroDocumento) Then
				iDni.RutaImagenAnverso = repo.RutaImagenAnverso
				iDni.RutaImagenReverso = repo.RutaImagenoReverso
			End If
		Next
	End Sub
End Class
