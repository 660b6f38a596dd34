' Contract for turning objects into XML or binary data and back, to and from files, MemoryStreams
' or byte arrays; only Serialize and DeSerialize take the form as a SerializeFormat value, while
' the other members fix it in their names.
Imports System.IO

''' <summary>
''' Declared without a modifier, so it is Friend; that is what lets its members take the Friend
''' SerializeFormat, which a Public interface could not expose.
''' </summary>
Interface ISerializer
    Sub Serialize(Of T)(fileName As String, obj As T, format As SerializeFormat)
    Function DeSerialize(Of T)(fileName As String, format As SerializeFormat) As T
    Sub XMLSerialize(Of T)(fileName As String, obj As T)
    Function XMLDeSerialize(Of T)(fileName As String) As T

    Function XMLSerializeToStream(Of T)(obj As T) As MemoryStream
    Function XMLSerializeToByteArray(Of T)(obj As T) As Byte()
    Function XMLDeSerializeFromBytes(Of T)(Data As Byte()) As T
    Sub BinarySerialize(fileName As String, obj As Object)
    Function BinarySerializeToStream(obj As Object) As MemoryStream
    Function BinarySerializeToByteArray(obj As Object) As Byte()
    Function BinaryDeserialize(Of T)(fileName As String) As T
    Function BinaryDeserializeFromByteArray(Of T)(data As Byte()) As T
    Function BinaryDeserializeFromStream(Of T)(fs As Stream) As T
End Interface
