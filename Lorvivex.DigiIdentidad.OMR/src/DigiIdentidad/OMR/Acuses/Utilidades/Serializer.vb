Imports System.Xml.Serialization

Namespace DigiIdentidad.OMR.Acuses.Utilidades
''' <summary>
''' The XML part of the suite's Serializer (a copy of the update agent's Utilidades.Serializer),
''' with the two methods the receipt models are saved and loaded with.
''' </summary>
Friend Class Serializer

#Region "Metodos para la serialización XML"

    ''' <summary>
    ''' Serializa el objeto a XML.
    ''' </summary>
    ''' <param name="fileName">Fichero de salida</param>
    ''' <param name="obj">Objeto  a serializar.</param>
    Public Sub XMLSerialize(Of T)(ByVal fileName As String, ByVal obj As T)
        Dim Serializer As New XmlSerializer(GetType(T))
        Using writer As New StreamWriter(fileName)
            Serializer.Serialize(writer, obj)
        End Using
    End Sub

    ''' <summary>
    ''' Deserializa una version XML del objeto.
    ''' </summary>
    ''' <param name="fileName">Nombre del fichero XML con el 
    ''' estado del objeto.</param>
    ''' <returns>El objeto deserializado.</returns>
    Public Function XMLDeSerialize(Of T)(ByVal fileName As String) As T
        Dim obj As T
        Dim Serializer As New XmlSerializer(GetType(T))
        Using oReader As New StreamReader(fileName)
            obj = DirectCast(Serializer.Deserialize(oReader), T)
        End Using
        Return obj
    End Function

#End Region

End Class

End Namespace
