''' <summary>
''' Holds one dictionary's name, XML file and folder path, along with a check flag that starts
''' False.
''' </summary>
Public Class CheckedListItemDiccionario
    Public Property Nombre As String
    Public Property ArchivoXML As String
    Public Property RutaDelDiccionario As String
    Public Property IsChecked As Boolean = False
    Public Sub New(ByVal nombreDiccionario As String, ByVal archivoXMLDiccionario As String, ByVal rutaDiccionario As String)
        Me.Nombre = nombreDiccionario
        Me.ArchivoXML = archivoXMLDiccionario
        Me.RutaDelDiccionario = rutaDiccionario
    End Sub
End Class
