' Picks how the repository of processed identity images is built from configuration. The
' scan-state flag is checked first, then the two integration checks. Both checks read the same
' Activated and ClassName keys and differ only in the namespace prefix they look for. One
' ClassName cannot begin with both prefixes, so at most one integration reports active.
Imports Lorvivex.DigiIdentidad.Repositorio
Imports Lorvivex.DigiIdentidad.Core
Imports System.Xml.Schema
Imports Lorvivex.DigiIdentidad.Core.Configuracion

Public Class FactoriaRepositorio
	''' <summary>
	''' Devuelve un repositorio según las opciones ConfigurarCarpetas
	''' </summary>
	Public Shared Function InstanciarRepositorioSegunOpciones() As Repositorio.Repositorio

		Dim retorno As Repositorio.Repositorio = Nothing
		' Any active mode gives a repository built from the processed-images folder with True. The
		' data folder is passed only in the fallback branch, together with False.
		If (New EstadoEscanIdentidad).EstaActivado() Then
			retorno = New Repositorio.Repositorio(ModOpcionesCarpetas.RutaCarpetasImagenesProcesadas, True)
		ElseIf IntegracionNexoLorvivexActivada() OrElse IntegracionEscanIdentidadActivada() Then
			retorno = New Repositorio.Repositorio(ModOpcionesCarpetas.RutaCarpetasImagenesProcesadas, True)
		Else
			retorno = New Repositorio.Repositorio(ModOpcionesCarpetas.RutaCarpetasImagenesProcesadas, ModOpcionesCarpetas.RutaCarpetasDatos, False)
		End If

		Return retorno
	End Function

	Friend Shared Function IntegracionNexoLorvivexActivada() As Boolean
		Return FactoriaRepositorio.IntegracionActivadaByNameSpace("Lorvivex.DigiIdentidad.Integracion.EnlaceLorvivex")
	End Function

	Friend Shared Function IntegracionEscanIdentidadActivada() As Boolean
		Return FactoriaRepositorio.IntegracionActivadaByNameSpace("Lorvivex.DigiIdentidad.Integracion.EscanIdentidad")
	End Function


	Private Shared Function IntegracionActivadaByNameSpace(ByVal nameSpaceIntegracion As String) As Boolean
		' Both keys are read from the external processing section, under either of its spellings.
		Dim keyActivated = Core.Configuracion.Configuracion.BoolFromStr(ObmezaDocumentoIdentidadExternalProcessingFactory.LeerClave("Activated"))
		If keyActivated Then
			Dim keyClassName = ObmezaDocumentoIdentidadExternalProcessingFactory.LeerClave("ClassName")
			' The prefix match ignores case: a ClassName of
			' Lorvivex.DigiIdentidad.Integracion.EscanIdentidad.X matches EscanIdentidad but not
			' EnlaceLorvivex.
			If keyClassName.ToLower.StartsWith(nameSpaceIntegracion.ToLower) Then
				Return True
			End If
		End If
		Return False
	End Function


End Class
