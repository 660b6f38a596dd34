''' <summary>
''' The reference symbols read from patterns.bin: for each symbol, the widths of the six spaces
''' between its seven strokes, as fractions of their sum. File layout (little-endian, written by
''' BinaryWriter): the ASCII bytes "CMC7", Int32 version (1), Int32 number of symbols, then for
''' each symbol Int32 EnumCMC7 value, Int32 number of spaces and that many Single.
''' GeneradorDePatrones writes it.
''' </summary>
Friend Class PatronesCMC7
    Private Const Firma As String = "CMC7"
    Private Const VersionFormato As Integer = 1

    Friend ReadOnly Property Huecos As New Dictionary(Of EnumCMC7, Single())

    ''' <summary>
    ''' Smallest distance between two symbols; a box is taken as a symbol only when it is closer
    ''' to it than half of this.
    ''' </summary>
    Friend ReadOnly Property DistanciaMinima As Double
        Get
            Dim minima As Double = Double.MaxValue
            For Each a In Huecos
                For Each b In Huecos
                    If a.Key <> b.Key Then minima = Math.Min(minima, Distancia(a.Value, b.Value))
                Next
            Next
            Return minima
        End Get
    End Property

    ''' <summary>
    ''' Sum of the absolute differences; vectors of different length are infinitely far apart.
    ''' </summary>
    Friend Shared Function Distancia(a As Single(), b As Single()) As Double
        If a.Length <> b.Length Then Return Double.MaxValue
        Dim suma As Double = 0
        For i As Integer = 0 To a.Length - 1
            suma += Math.Abs(a(i) - b(i))
        Next
        Return suma
    End Function

    Friend Shared Function Cargar(Ruta As String) As PatronesCMC7
        If String.IsNullOrEmpty(Ruta) OrElse Not File.Exists(Ruta) Then
            Throw New FileNotFoundException("No se encuentra el archivo de patrones CMC7", Ruta)
        End If
        Dim patrones As New PatronesCMC7
        Using lector As New BinaryReader(File.OpenRead(Ruta))
            If New String(lector.ReadChars(4)) <> Firma OrElse lector.ReadInt32() <> VersionFormato Then
                Throw New InvalidDataException("El archivo de patrones CMC7 no tiene un formato válido: " & Ruta)
            End If
            Dim cuantos As Integer = lector.ReadInt32()
            For i As Integer = 1 To cuantos
                Dim simbolo As EnumCMC7 = CType(lector.ReadInt32(), EnumCMC7)
                Dim huecos(lector.ReadInt32() - 1) As Single
                For j As Integer = 0 To huecos.Length - 1
                    huecos(j) = lector.ReadSingle()
                Next
                patrones.Huecos(simbolo) = huecos
            Next
        End Using
        Return patrones
    End Function

    Friend Sub Guardar(Ruta As String)
        Using escritor As New BinaryWriter(File.Create(Ruta))
            escritor.Write(Firma.ToCharArray())
            escritor.Write(VersionFormato)
            escritor.Write(Huecos.Count)
            For Each patron In Huecos
                escritor.Write(CInt(patron.Key))
                escritor.Write(patron.Value.Length)
                For Each hueco In patron.Value
                    escritor.Write(hueco)
                Next
            Next
        End Using
    End Sub
End Class
