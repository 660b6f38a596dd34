' Checks an XML file against an XSD schema and reports the result as a Boolean.
Imports System.Xml
Imports System.Xml.Schema

Public Class UtilidadesXML

    Public Function ValidarContraEsquema(ByVal ArchivoXML As String, ByVal EsquemaXSD As String) As Boolean

        Dim objDoc As New XmlDocument()
        objDoc.XmlResolver = Nothing
        Dim objSchema As New XmlSchemaSet()
        ' Only an XmlException while loading becomes False; other exceptions propagate. Validation
        ' errors go to an empty callback, so CheckValidity returns False instead of throwing.
        Try
            objSchema.Add(Nothing, New XmlTextReader(EsquemaXSD, XmlNodeType.Document, Nothing))
            objDoc.Load(ArchivoXML)
        Catch objException As XmlException
            Return False
        End Try
        objDoc.Schemas = objSchema
        Return objDoc.CreateNavigator().CheckValidity(objDoc.Schemas, New ValidationEventHandler(AddressOf ValidationCallBack))

    End Function

    'Event handler for use when validating documents against schemas
    Private Sub ValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)
    End Sub

End Class
