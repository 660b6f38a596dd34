''' <summary>
''' Values for the format argument of ISerializer.Serialize and DeSerialize.
''' </summary>
Friend Enum SerializeFormat As Integer
    XML = 0
    SOAP = 1
    Binary = 2
End Enum
