Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' Codes of the traveller register and form: the document type letter (D Spanish DNI, P passport,
''' C Spanish driving licence, N Spanish residence permit, I other identity document) and the sex
''' letter (F, M).
''' </summary>
Public Class HelperTransformaciones

    Public Function GetTipoDocumentoHotel(tipo As ntnTipoDocumento) As String
        Select Case tipo
            Case ntnTipoDocumento.DNI, ntnTipoDocumento.eDNI, ntnTipoDocumento.eDNI30, ntnTipoDocumento.eDNI40,
                 ntnTipoDocumento.DNIAntiguo, ntnTipoDocumento.DNI_ESPANYOL, ntnTipoDocumento.DNIOrientativo
                Return "D"
            Case ntnTipoDocumento.Pasaporte, ntnTipoDocumento.PasaporteEuropeo, ntnTipoDocumento.PasaporteEspecial,
                 ntnTipoDocumento.PasaporteEspecialDiplomatico, ntnTipoDocumento.PasaporteEspecialOficial,
                 ntnTipoDocumento.InternationalPassport, ntnTipoDocumento.PasaporteNoConforme
                Return "P"
            Case ntnTipoDocumento.PermisoConducir
                Return "C"
            Case ntnTipoDocumento.PermisoResidencia, ntnTipoDocumento.ePermisoResidencia, ntnTipoDocumento.NIE,
                 ntnTipoDocumento.NIEAntiguo, ntnTipoDocumento.NIEVerde, ntnTipoDocumento.NIE_NT,
                 ntnTipoDocumento.AutorizacionResidencia, ntnTipoDocumento.AutorizacionResidenciaNoComunitario
                Return "N"
            Case Else
                Return "I"
        End Select
    End Function

    ''' <summary>
    ''' Same rule as the register line: any value other than Mujer is "M".
    ''' </summary>
    Public Function GetSexoVisitante(sexo As ntnSexo) As String
        If sexo = ntnSexo.Mujer Then Return "F"
        Return "M"
    End Function

End Class
