' Exception raised when a dictionary file cannot be read. The overloads that take ruta store that
' path in Data under the key "Ruta", so handlers can recover the file path without parsing the
' message.
Imports System.Runtime.Serialization

<Serializable>
Public Class CargaDiccionarioException
    Inherits Exception

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(message As String)
        MyBase.New(message)

    End Sub

    Public Sub New(message As String, ruta As String)
        MyBase.New(message)
        Me.Data.Add("Ruta", ruta)
    End Sub

    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)

    End Sub

    Public Sub New(message As String, inner As Exception, ruta As String)
        MyBase.New(message, inner)
        Me.Data.Add("Ruta", ruta)
    End Sub

    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)

    End Sub

End Class
