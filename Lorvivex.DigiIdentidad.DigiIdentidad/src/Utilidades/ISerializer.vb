Namespace Utilidades

    Friend Enum SerializeFormat
        XML = 0
        SOAP = 1
        Binary = 2
    End Enum

    ''' <summary>
    ''' What callers reach through the interface of Serializer: a file written in one format and read
    ''' back in that same format.
    ''' </summary>
    Friend Interface ISerializer
        Sub Serialize(Of T)(ByVal fileName As String, ByVal obj As T, ByVal format As SerializeFormat)
        Function DeSerialize(Of T)(ByVal fileName As String, ByVal format As SerializeFormat) As T
        Sub XMLSerialize(Of T)(ByVal fileName As String, ByVal obj As T)
        Function XMLDeSerialize(Of T)(ByVal fileName As String) As T
    End Interface

End Namespace
