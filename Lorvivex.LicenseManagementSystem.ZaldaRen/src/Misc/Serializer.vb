Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    Public Interface ISerializer
        Sub BinarySerialize(ByVal path As String, ByVal obj As Object)
        Function BinaryDeserialize(Of T)(ByVal path As String) As T
        Function BinarySerializeToByteArray(ByVal obj As Object) As Byte()
        Function BinaryDeserializeFromByteArray(Of T)(ByVal data As Byte()) As T
        Function XMLDeSerializeFromBytes(Of T)(ByVal data As Byte()) As T
    End Interface

    ''' <summary>
    ''' Binario (BinaryFormatter) para los archivos Client.bin e IdH.bin; XML (XmlSerializer) para
    ''' el contenido descifrado del archivo de licencias.
    ''' </summary>
    Public Class Serializer
        Implements ISerializer

        Public Sub BinarySerialize(ByVal path As String, ByVal obj As Object) Implements ISerializer.BinarySerialize
            Using fs As New FileStream(path, FileMode.Create, FileAccess.Write)
                Dim bf As New BinaryFormatter()
                bf.Serialize(fs, obj)
            End Using
        End Sub

        Public Function BinaryDeserialize(Of T)(ByVal path As String) As T Implements ISerializer.BinaryDeserialize
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read)
                Dim bf As New BinaryFormatter()
                Return CType(bf.Deserialize(fs), T)
            End Using
        End Function

        Public Function BinarySerializeToByteArray(ByVal obj As Object) As Byte() Implements ISerializer.BinarySerializeToByteArray
            Using ms As New MemoryStream()
                Dim bf As New BinaryFormatter()
                bf.Serialize(ms, obj)
                Return ms.ToArray()
            End Using
        End Function

        Public Function BinaryDeserializeFromByteArray(Of T)(ByVal data As Byte()) As T Implements ISerializer.BinaryDeserializeFromByteArray
            Using ms As New MemoryStream(data)
                Dim bf As New BinaryFormatter()
                Return CType(bf.Deserialize(ms), T)
            End Using
        End Function

        Public Function XMLDeSerializeFromBytes(Of T)(ByVal data As Byte()) As T Implements ISerializer.XMLDeSerializeFromBytes
            Using ms As New MemoryStream(data)
                Dim xs As New XmlSerializer(GetType(T))
                Return CType(xs.Deserialize(ms), T)
            End Using
        End Function
    End Class
End Namespace
