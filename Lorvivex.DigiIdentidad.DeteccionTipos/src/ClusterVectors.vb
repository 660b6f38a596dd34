Imports System.Xml.Serialization

''' <summary>
''' One pattern: the hue vector of a reference image of a document face (as
''' ImagesHelper.CalculateNormalizedHues gives it), the face it stands for and the lowest
''' correlation at which an image counts as that face.
''' </summary>
Public Class ClusterVector
    <XmlAttribute()> Public Property IdImageType As Integer
    <XmlAttribute()> Public Property MinConfidence As Double
    <XmlAttribute()> Public Property Hues As Integer()
End Class

''' <summary>
''' The pattern set of a patterns folder.
''' </summary>
Public Class ClusterVectors
    Public Property Clusters As New List(Of ClusterVector)
End Class

''' <summary>
''' Correlation of an image with one pattern.
''' </summary>
Public Class ClusterConfidence
    Public Property ClusterInfo As ClusterVector
    Public Property Confidence As Double
End Class

''' <summary>
''' Reads and writes the pattern set, the file ClusterVectors.xml (XmlSerializer of
''' ClusterVectors) in the patterns folder.
''' </summary>
Friend Class ClusterVectorsHelper
    Friend Const NombreArchivo As String = "ClusterVectors.xml"
    Private ReadOnly _rutaArchivo As String

    Public Sub New(rutaCarpetaPatrones As String)
        _rutaArchivo = IO.Path.Combine(rutaCarpetaPatrones, NombreArchivo)
    End Sub

    ''' <summary>
    ''' Nothing when the file is missing or cannot be read, which DeteccionTipos and its callers
    ''' report as patterns that could not be loaded.
    ''' </summary>
    Public Function GetClusterVectors() As ClusterVectors
        Try
            Using lector As IO.Stream = IO.File.OpenRead(_rutaArchivo)
                Return CType(New XmlSerializer(GetType(ClusterVectors)).Deserialize(lector), ClusterVectors)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Friend Sub SaveClusterVectors(vectores As ClusterVectors)
        Using escritor As IO.Stream = IO.File.Create(_rutaArchivo)
            Call New XmlSerializer(GetType(ClusterVectors)).Serialize(escritor, vectores)
        End Using
    End Sub
End Class
