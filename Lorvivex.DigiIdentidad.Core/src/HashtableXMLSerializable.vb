Imports System.Xml.Serialization
Imports System.Xml
Imports System.Xml.Schema

Public Class HashtableXMLSerializable : Inherits Hashtable : Implements IXmlSerializable

#Region " Miembros De IXmlSerializable "
    Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
        Return Nothing
    End Function

    Public Sub ReadXml(ByVal reader As XmlReader) Implements IXmlSerializable.ReadXml
        ' Depth of the wrapper element the reader starts on. It is used at the end to recognise
        ' that element's closing tag.
        Dim wrapperDepth As Integer = reader.Depth
        reader.Read()
        reader.ReadStartElement("dictionary")

        Try
            DeserializeItemKeyFormat(reader)
        Catch ex As Exception
            DeserializeGDVFormat(reader)
        End Try

        ' Consumes the closing tag of the element that holds this object, if still pending.
        reader.MoveToContent()
        ' XmlSerializer expects ReadXml to consume the wrapper's end tag. Leaving it would
        ' misalign the reading of the following elements.
        If reader.NodeType = XmlNodeType.EndElement AndAlso reader.Depth = wrapperDepth Then
            reader.ReadEndElement()
        End If

    End Sub

    Private Sub DeserializeItemKeyFormat(ByVal reader As XmlReader)
        Dim tLista As Type = New List(Of String)().GetType()
        Dim elDeserializador As XmlSerializer = New XmlSerializer(tLista)

        While reader.NodeType <> XmlNodeType.EndElement
            reader.ReadStartElement("item")

            'Deserializar la llave
            Dim key As String = reader.ReadElementString("key")

            'Deserializar el valor como cadena XML = lista
            Dim Lista As List(Of String) = elDeserializador.Deserialize(reader)
            reader.ReadEndElement()

            reader.MoveToContent()

            ' Later entries with an existing key are ignored, so duplicates never make Add throw.
            If Not ContainsKey(key) Then
                Me.Add(key, Lista)
            End If

        End While

        reader.ReadEndElement()
    End Sub

    Private Sub DeserializeGDVFormat(ByVal reader As XmlReader)
        Dim tLista As Type = New GDV().GetType()
        Dim elDeserializador As XmlSerializer = New XmlSerializer(tLista)

        While reader.NodeType <> XmlNodeType.EndElement
            reader.ReadStartElement("I")

            'Deserializar la llave
            Dim key As String = reader.ReadElementString("K")

            ' Deserializar el valor como cadena XML = Lista
            Dim Lista As GDV = elDeserializador.Deserialize(reader)
            Dim ListaDef As New List(Of String)

            Lista.ForEach(Sub(t) ListaDef.Add(t))

            reader.ReadEndElement()
            reader.MoveToContent()


            If Not ContainsKey(key) Then
                Me.Add(key, ListaDef)
            End If

        End While

        reader.ReadEndElement()
    End Sub

    Public Sub WriteXml(ByVal writer As XmlWriter) Implements IXmlSerializable.WriteXml
        Dim tLista As Type = New GDV().GetType()
        Dim sValue As XmlSerializer = New XmlSerializer(tLista)

        writer.WriteStartElement("dictionary")


        ' Each value must be a List(Of String). It is copied into a GDV so the list is written
        ' under the GDV root that DeserializeGDVFormat expects.
        For Each key As Object In Keys
            ' Serializar el valor como cadena XML = la conversión explícita a Cadena
            ' podría necesitarse en otros casos
            Dim ListaAux As List(Of String) = Me(key)
            Dim LGDV = New GDV()
            ListaAux.ForEach(Sub(t) LGDV.Add(t))

            writer.WriteStartElement("I")

            ' Serializar la llave
            writer.WriteElementString("K", key.ToString())

            sValue.Serialize(writer, LGDV, Nothing)

            writer.WriteEndElement()
        Next

        writer.WriteEndElement()
    End Sub

#End Region
End Class
