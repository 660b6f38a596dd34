Imports System.Xml.Serialization
Imports Lorvivex.DigiIdentidad.Core

Partial Friend NotInheritable Class OpcionesGeneral
End Class
