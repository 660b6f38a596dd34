Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters

' Copy of the update agent's Utilidades.Serializer without its SOAP members, which this
' part's ISerializer does not have.
Namespace Utilidades
Friend Class Serializer : Implements ISerializer

#Region " Constructor y destructor "

    Public Sub New()

    End Sub

#End Region

#Region "Metodos de acceso"


    ''' <summary>
    ''' Serializa un objeto al formato indicado.
    ''' </summary>
    ''' <param name="fileName">Nombre del fichero en el que serializar.</param>
    ''' <param name="obj">Objeto a serializar.</param>
    ''' <param name="format">Formato de serializaciòn.</param>
    Public Sub Serialize(Of T)(ByVal fileName As String, ByVal obj As T, ByVal format As SerializeFormat) Implements ISerializer.Serialize
        Select Case format
            Case SerializeFormat.XML
                XMLSerialize(fileName, obj)
            Case SerializeFormat.Binary
                BinarySerialize(fileName, obj)
        End Select
    End Sub

    ''' <summary>
    ''' Deserializa un objeto a partir de un fichero
    ''' al formato indicado.
    ''' </summary>
    ''' <param name="fileName">Nombre del fichero
    ''' a deserializar.</param>
    ''' <param name="format">Formato de serializaciòn</param>
    ''' <returns>El objeto deserializado.</returns>
    Public Function DeSerialize(Of T)(ByVal fileName As String, ByVal format As SerializeFormat) As T Implements ISerializer.DeSerialize
        Dim obj As T
        Select Case format
            Case SerializeFormat.XML
                obj = XMLDeSerialize(Of T)(fileName)
            Case SerializeFormat.Binary
                obj = BinaryDeserialize(Of T)(fileName)
        End Select
        Return obj
    End Function

#Region "Metodos para la serialización XML"

    ''' <summary>
    ''' Serializa el objeto a XML.
    ''' </summary>
    ''' <param name="fileName">Fichero de salida</param>
    ''' <param name="obj">Objeto  a serializar.</param>
    Public Sub XMLSerialize(Of T)(ByVal fileName As String, ByVal obj As T) Implements ISerializer.XMLSerialize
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
    Public Function XMLDeSerialize(Of T)(ByVal fileName As String) As T Implements ISerializer.XMLDeSerialize
        Dim obj As T
        Dim Serializer As New XmlSerializer(GetType(T))
        Using oReader As New StreamReader(fileName)
            obj = DirectCast(Serializer.Deserialize(oReader), T)
        End Using
        Return obj
    End Function

    ''' <summary>
    ''' Serializa un objeto en un stream de memoria.
    ''' </summary>
    ''' <param name="obj">Objeto a serializar.</param>
    Public Function XMLSerializeToStream(Of T)(ByVal obj As T) As System.IO.MemoryStream Implements ISerializer.XMLSerializeToStream
        Dim Serializer As New XmlSerializer(GetType(T))
        Dim oStream As New System.IO.MemoryStream
        Serializer.Serialize(oStream, obj)
        Return oStream
    End Function

    Public Function XMLSerializeToByteArray(Of T)(ByVal obj As T) As Byte() Implements ISerializer.XMLSerializeToByteArray
        Return XMLSerializeToStream(obj).ToArray
    End Function

    Public Function XMLDeSerializeFromBytes(Of T)(ByVal Data As Byte()) As T Implements ISerializer.xmlDeSerializeFromBytes
        Dim Serializer As New XmlSerializer(GetType(T))
        Dim MemoryStream As New System.IO.MemoryStream(Data)
        Dim Obj As T
        Obj = DirectCast(Serializer.Deserialize(MemoryStream), T)
        MemoryStream.Close()
        Return Obj
    End Function

#End Region

#Region "Metodos para la serializacion binaria"
    Public Sub BinarySerialize(ByVal fileName As String, ByVal obj As Object) Implements ISerializer.BinarySerialize
        Dim fs As New FileStream(fileName, FileMode.Create)
        Dim bf As New Binary.BinaryFormatter
        Try
            bf.Serialize(fs, obj)
        Finally
            fs.Close()
        End Try
    End Sub

    Public Function BinarySerializeToStream(ByVal obj As Object) As System.IO.MemoryStream Implements ISerializer.BinarySerializeToStream
        Dim oStream As New System.IO.MemoryStream
        Dim Serializer As New Binary.BinaryFormatter
        Serializer.Serialize(oStream, obj)
        Return oStream
    End Function

    Public Function BinarySerializeToByteArray(ByVal obj As Object) As Byte() Implements ISerializer.BinarySerializeToByteArray
        Return BinarySerializeToStream(obj).ToArray
    End Function

    Public Function BinaryDeserialize(Of T)(ByVal fileName As String) As T Implements ISerializer.BinaryDeserialize
        Dim obj As T
        Dim Stream As New System.IO.FileStream(fileName, FileMode.Open)
        Dim Serializer As New Binary.BinaryFormatter
        Try
            obj = DirectCast(Serializer.Deserialize(Stream), T)
        Finally
            Stream.Close()
        End Try
        Return obj
    End Function

    Public Function BinaryDeserializeFromByteArray(Of T)(ByVal data As Byte()) As T Implements ISerializer.BinaryDeserializeFromByteArray
        Dim Serializer As New Binary.BinaryFormatter
        Dim Stream As New MemoryStream(data)
        Dim obj As T
        obj = DirectCast(Serializer.Deserialize(Stream), T)
        Stream.Close()
        Return obj
    End Function

    Public Function BinaryDeserializeFromStream(Of T)(ByVal fs As System.IO.Stream) As T Implements ISerializer.BinaryDeserializeFromStream
        Dim Serializer As New Binary.BinaryFormatter
        Return Serializer.Deserialize(fs)
    End Function
#End Region

#End Region

End Class

End Namespace
