' Holds a document's classification flag and its confidence, which starts at -1.
Imports Lorvivex.DigiIdentidad.Integracion

Public Class Documento

#Region "Propiedades"

    Public Clasificado As Boolean = False
    Public ClasificadoConfianza As Double = -1

#End Region

    Sub New()

    End Sub

End Class
