Imports System.IO

Namespace DigiIdentidad.OMR.Acuses
    Friend Enum SerializeFormat
        XML 'Para archivos temporales o debug de lo que estamos haciendo
        SOAP  'Para Web Methods que podrán ser invocados por otras aplicaciones
        Binary  'Para mantener tablas en memoria como caches
    End Enum

    Friend Interface ISerializer
        ''' <summary>
        ''' A file written with one format can only be read back by DeSerialize given that same
        ''' format.
        ''' </summary>
        Sub Serialize(Of T)(ByVal fileName As String, ByVal obj As T, ByVal format As SerializeFormat)
        Function DeSerialize(Of T)(ByVal fileName As String, ByVal format As SerializeFormat) As T
        Sub XMLSerialize(Of T)(ByVal fileName As String, ByVal obj As T)
        Function XMLDeSerialize(Of T)(ByVal fileName As String) As T
        Function XMLSerializeToStream(Of T)(ByVal obj As T) As MemoryStream
        Function XMLSerializeToByteArray(Of T)(ByVal obj As T) As Byte()
        Function XMLDeSerializeFromBytes(Of T)(ByVal Data As Byte()) As T
        ''' <summary>
        ''' Binary writers take Object, so the type is not checked on write; the reader's T must
        ''' match the stored object.
        ''' </summary>
        Sub BinarySerialize(ByVal fileName As String, ByVal obj As Object)
        Function BinarySerializeToStream(ByVal obj As Object) As MemoryStream
        Function BinarySerializeToByteArray(ByVal obj As Object) As Byte()
        Function BinaryDeserialize(Of T)(ByVal fileName As String) As T
        Function BinaryDeserializeFromByteArray(Of T)(ByVal data() As Byte) As T
        Function BinaryDeserializeFromStream(Of T)(ByVal fs As Stream) As T
    End Interface


End Namespace
