''' <summary>
''' Contract for turning generic objects into XML, SOAP or binary form, stored in files, memory
''' streams or byte arrays, and reading them back. This enum picks the format for the generic
''' Serialize and DeSerialize entry points, while the other members name their format directly.
''' </summary>
Friend Enum SerializeFormat
    XML = 0
    SOAP = 1
    Binary = 2
End Enum

Friend Interface ISerializer
    Sub Serialize(Of T)(ByVal fileName As String, ByVal obj As T, ByVal format As SerializeFormat)
    Function DeSerialize(Of T)(ByVal fileName As String, ByVal format As SerializeFormat) As T
    Sub XMLSerialize(Of T)(ByVal fileName As String, ByVal obj As T)
    Function XMLDeSerialize(Of T)(ByVal fileName As String) As T
    Function XMLSerializeToStream(Of T)(ByVal obj As T) As System.IO.MemoryStream
    Function XMLSerializeToByteArray(Of T)(ByVal obj As T) As Byte()
    Function XMLDeSerializeFromBytes(Of T)(ByVal Data As Byte()) As T
    ''' <summary>
    ''' The SOAP and binary writers take Object rather than a type parameter, so only their readers
    ''' are generic.
    ''' </summary>
    Sub SOAPSerialize(ByVal fileName As String, ByVal obj As Object)
    Function SoapDeserialize(Of T)(ByVal fileName As String) As T
    Sub BinarySerialize(ByVal fileName As String, ByVal obj As Object)
    Function BinarySerializeToStream(ByVal obj As Object) As System.IO.MemoryStream
    Function BinarySerializeToByteArray(ByVal obj As Object) As Byte()
    Function BinaryDeserialize(Of T)(ByVal fileName As String) As T
    Function BinaryDeserializeFromByteArray(Of T)(ByVal data As Byte()) As T
    Function BinaryDeserializeFromStream(Of T)(ByVal fs As System.IO.Stream) As T
End Interface
