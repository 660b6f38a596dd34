' Holds the boxes found in an image as MyBlob entries and derives layout figures from them: mean,
' minimum and maximum sizes, the mean left edge, and the highest and lowest box. Each figure is
' recomputed from the current contents on every read. DeducirNewTop combines the topmost box with
' the mean sizes to synthesize one more box above it.
Imports AForge
Imports AForge.Imaging
Imports AForge.Imaging.Filters
Imports System.Math
Imports System.Drawing.Imaging
Imports Lorvivex.Imaging
Imports System.Linq

Namespace DigiIdentidad.OMR.Acuses
Class MyBlobs
    Inherits List(Of MyBlob)

    Private _numeroEsperadoCasillas As Integer = 0

    Public Sub New(blobs As List(Of Blob), numeroEsperadoCasillas As Integer)
        _numeroEsperadoCasillas = numeroEsperadoCasillas
        For Each b In blobs
            Add(New MyBlob(b))
        Next
    End Sub

    Public ReadOnly Property AnchuraMedia As Double
        Get
            ' Means go through UtlEstadist.MediaConDescartes with 2 as its second argument, on
            ' Single copies of the values; AlturaMedia and AreaMedia use the same call.
            Return UtlEstadist.MediaConDescartes((From blob In Me Select CSng(blob.Rectangle.Width)).ToArray, 2)
        End Get
    End Property

    Public ReadOnly Property AnchuraMinima As Integer
        Get
            ' Min and Max throw InvalidOperationException on an empty list, as does Average in X.
            Return (From n In Me Select n.Rectangle.Width).Min
        End Get
    End Property

    Public ReadOnly Property AnchuraMaxima As Integer
        Get
            Return (From n In Me Select n.Rectangle.Width).Max
        End Get
    End Property

    Public ReadOnly Property AlturaMedia As Double
        Get
            Return UtlEstadist.MediaConDescartes((From n In Me Select CSng(n.Rectangle.Height)).ToArray, 2)
        End Get
    End Property

    Public ReadOnly Property AlturaMinima As Double
        Get
            Return (From n In Me Select n.Rectangle.Height).Min
        End Get
    End Property

    Public ReadOnly Property AlturaMaxima As Double
        Get
            Return (From n In Me Select n.Rectangle.Height).Max
        End Get
    End Property

    Public ReadOnly Property AreaMedia As Double
        Get
            Return UtlEstadist.MediaConDescartes((From n In Me Select CSng(n.Area)).ToArray, 2)
        End Get
    End Property

    Public ReadOnly Property X As Integer
        Get
            ' CInt rounds half to even, so left edges 10 and 11 average 10.5 and give 10.
            Return CInt((From n In Me Select px = n.Rectangle.X).Average())
        End Get
    End Property

    Public Function GetTopBlob() As MyBlob
        ' Image Y grows downward, so the smallest center Y is the highest box; an empty list
        ' yields Nothing.
        Return (From n In Me Order By n.CentroRectangulo.Y).FirstOrDefault
    End Function

    Public Function GetBottomBlob() As MyBlob
        Return (From n In Me Order By n.CentroRectangulo.Y Descending).FirstOrDefault
    End Function

    Public Function DeducirNewTop(grosorMedioLineasDivisorias As Integer) As MyBlob
        Dim top As MyBlob = GetTopBlob()
        ' The new box keeps the top box's left edge and ends one line thickness above it: Top 100,
        ' thickness 4 and mean height 20 give Top 76.
        Return New MyBlob(New System.Drawing.Rectangle(top.Rectangle.Left, CInt(top.Rectangle.Top - grosorMedioLineasDivisorias - AlturaMedia), CInt(AnchuraMedia), CInt(AlturaMedia)))
    End Function

End Class

End Namespace
