' Reads and writes objects as XML through XmlSerializer or as binary through BinaryFormatter, to
' files, byte arrays or memory streams. Serialize and DeSerialize pick the method from a
' SerializeFormat value. The XML file pair is what the acknowledgement configuration uses to load
' and save its settings. Each call builds its own serializer, so no state is shared between calls.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports System.Xml.Serialization

Namespace Utilidades
Friend Class Serializer
    Implements ISerializer

#Region " Implements "

#Region " ISerializer Members "

    ''' <summary>
    ''' SOAP throws; a format value not listed writes nothing.
    ''' </summary>
    Public Sub Serialize(Of T)(ByVal fileName As String, ByVal obj As T, ByVal format As SerializeFormat) Implements ISerializer.Serialize
        Select Case format
            Case SerializeFormat.XML
                XMLSerialize(fileName, obj)
            Case SerializeFormat.SOAP
                Throw New NotImplementedException()
            Case SerializeFormat.Binary
                BinarySerialize(fileName, obj)
        End Select
    End Sub

    ''' <summary>
    ''' For a format not listed, returns Nothing (the default of T) without reading the file.
    ''' </summary>
    Public Function DeSerialize(Of T)(ByVal fileName As String, ByVal format As SerializeFormat) As T Implements ISerializer.DeSerialize
        Dim parameter As T = Nothing
        Select Case format
            Case SerializeFormat.XML
                parameter = XMLDeSerialize(Of T)(fileName)
            Case SerializeFormat.SOAP
                Throw New NotImplementedException
            Case SerializeFormat.Binary
                parameter = BinaryDeserialize(Of T)(fileName)
        End Select
        Return parameter
    End Function

#End Region

#End Region


    Public Sub XMLSerialize(Of T)(ByVal fileName As String, ByVal obj As T) Implements ISerializer.XMLSerialize
        Dim xS As New XmlSerializer(GetType(T))
        ' Creates the file or overwrites it completely.
        Using sW As New StreamWriter(fileName)
            xS.Serialize(sW, obj)
        End Using
    End Sub

    Public Function XMLDeSerialize(Of T)(ByVal fileName As String) As T Implements ISerializer.XMLDeSerialize
        Dim xS As New XmlSerializer(GetType(T))
        Using sR As New StreamReader(fileName)
            Return DirectCast(xS.Deserialize(sR), T)
        End Using
    End Function

    ''' <summary>
    ''' The returned stream is left positioned at its end, so a caller must reset Position before
    ''' reading it; ToArray ignores the position.
    ''' </summary>
    Public Function XMLSerializeToStream(Of T)(ByVal obj As T) As MemoryStream
        Dim xS As New XmlSerializer(GetType(T))
        Dim Fs As MemoryStream = New MemoryStream()
        xS.Serialize(Fs, obj)
        Return Fs
    End Function

    Public Function XMLSerializeToByteArray(Of T)(ByVal obj As T) As Byte()
        Return XMLSerializeToStream(Of T)(obj).ToArray()
    End Function


    ''' <summary>
    ''' Reads the whole array from its start; the bytes must come from XML of the same type T.
    ''' </summary>
    Public Function XMLDeSerializeFromBytes(Of T)(ByVal Data As Byte()) As T
        Dim xS As New XmlSerializer(GetType(T))
        Dim Fs As MemoryStream = New MemoryStream(Data)
        Dim o As T = DirectCast(xS.Deserialize(Fs), T)
        Fs.Close()
        Return o
    End Function

    ''' <summary>
    ''' FileMode.Create truncates an existing file; the Finally closes it even when serialization
    ''' fails.
    ''' </summary>
    Public Sub BinarySerialize(ByVal fileName As String, ByVal obj As Object)
        'Serializar
        Dim Fs As FileStream = New FileStream(fileName, FileMode.Create)
        Dim Bf As BinaryFormatter = New BinaryFormatter
        Try
            Bf.Serialize(Fs, obj)
        Finally
            Fs.Close()
        End Try
    End Sub

    Public Function BinarySerializeToStream(ByVal obj As Object) As MemoryStream
        Dim Fs As MemoryStream = New MemoryStream
        Dim Bf As BinaryFormatter = New BinaryFormatter
        Bf.Serialize(Fs, obj)
        Return Fs
    End Function


    Public Function BinarySerializeToByteArray(ByVal obj As Object) As Byte()
        Return BinarySerializeToStream(obj).ToArray()
    End Function

    Public Function BinaryDeserialize(Of T)(ByVal fileName As String) As T
        Dim Fs As FileStream
        Dim Bf As BinaryFormatter

        ' FileMode.Open throws if the file does not exist.
        Fs = New FileStream(fileName, FileMode.Open)
        Bf = New BinaryFormatter()
        Dim p As T
        Try
            p = DirectCast(Bf.Deserialize(Fs), T)
        Finally
            Fs.Close()
        End Try
        Return p
    End Function

    Public Function BinaryDeserializeFromByteArray(Of T)(ByVal data As Byte()) As T
        Dim Bf As BinaryFormatter
        Bf = New BinaryFormatter()
        Dim Fs = New MemoryStream(data)
        Dim p As T
        p = DirectCast(Bf.Deserialize(Fs), T)
        Fs.Close()
        Return p
    End Function

    ''' <summary>
    ''' Reads from the stream's current position and leaves it open; the caller owns and closes it.
    ''' </summary>
    Public Function BinaryDeserializeFromStream(Of T)(ByVal fs As Stream) As T
        Dim Bf As BinaryFormatter
        Bf = New BinaryFormatter()
        Return Bf.Deserialize(fs)
    End Function

End Class
End Namespace
