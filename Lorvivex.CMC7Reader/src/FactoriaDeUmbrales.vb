''' <summary>
''' Clase creada para generar los umbrales dependiendo de los parámetros del reconocimiento.Centrariza los umbrales para hacer más eficiente el seguimiento
''' </summary>
''' <remarks></remarks>
Friend Class FactoriaDeUmbrales
    ''' <summary>
    ''' Enumeración usada para abstraerse de la versión de GDPicture instalada. 
    ''' </summary>
    ''' <remarks>No está bien orientada a objetos, pero no queda más remedio dado que 
    ''' los ejecutables no son intercambiables entre versiones(1 archivo 1 ejecutable), esto permite instalar el producto 
    ''' tanto sobre la versión 8 como sobre la versión 9 de GDPicture</remarks>
    Private Enum GdViewerVersion As Integer
        ''' <summary>
        ''' La instancia de GDPicture todavía no está establecida en la factoría
        ''' </summary>
        ''' <remarks></remarks>
        No_Establecida = 0
        ''' <summary>
        ''' La instancia de GDPicture está establecida para funcionar sobre la versión 8 de GDPicture
        ''' </summary>
        ''' <remarks></remarks>
        Ocho = 8
        ''' <summary>
        ''' La instancia de GDPicture está establecida para funcionar sobre la versión 9 de GDPicture
        ''' </summary>
        ''' <remarks></remarks>
        Nueve = 9
    End Enum
''' <summary>
''' Version number read through GdPictureImaging.GetVersion in the constructor; only DetectaVersion
''' uses it, to choose _eversion.
''' </summary>
Private Property _version As Double
''' <summary>
''' Chooses which set of constants every getter returns; while it is No_Establecida, every property
''' read throws instead of returning a value.
''' </summary>
Private Property _eversion As GdViewerVersion
    ''' <summary>
    ''' Obtiene el umbral de detección de pixel negro para delimitar las columnas de píxeles
    ''' utilizado para el delimitador de caracteres y el buscador de la izquierda de caracteres.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BuscarIzqCaracter As Single
        Get
            ' Passed as the IsBlank threshold in DelimitadorDeCaracteres.BuscarIzqCaracter, which
            ' moves right over one-pixel columns of the binary image until one is not blank: 50
            ' for 8.x, 99.9 for 9.x.
            If _eversion = GdViewerVersion.Ocho Then
                Return 50
            ElseIf _eversion = GdViewerVersion.Nueve Then
                Return 99.9
            Else
                ' Reached when the installed version is outside 8.x and 9.x, for example 10.0; the
                ' constructor does not fail, so the error appears at the first threshold read,
                ' which in Delimitar is this left-edge search.
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el umbral que determina el porcentaje de píxeles negros necesarios en una columna para considerarse dentro de un caarcter.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BuscarAnchoCaracter As Single
        Get
            ' Used by BuscarAnchoCaracter, which widens a character while its two-pixel columns
            ' are not blank; it holds the same values as the left-edge threshold but is separate,
            ' so either can change alone.
            If _eversion = GdViewerVersion.Ocho Then
                Return 50
            ElseIf _eversion = GdViewerVersion.Nueve Then
                Return 99.9
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Threshold for BuscarTopCaracter, which tests one-row strips of the original image, not the
    ''' binary copy, moving down until a row is not blank: 75 for 8.x, 99.9 for 9.x.
    ''' </summary>
    Public ReadOnly Property BuscarTopCaracter As Single
        Get
            If _eversion = GdViewerVersion.Ocho Then
                Return 75
            ElseIf _eversion = GdViewerVersion.Nueve Then
                Return 99.9
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Threshold for BuscarAltoCaracter, which grows the tested area one row at a time while it is
    ''' not blank, for at most 31 steps: 60 for 8.x, 99.9 for 9.x.
    ''' </summary>
    Public ReadOnly Property BuscarAltoCaracter As Single
        Get
            If _eversion = GdViewerVersion.Ocho Then
                Return 60
            ElseIf _eversion = GdViewerVersion.Nueve Then
                Return 99.9
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Each list getter builds a new list on every read, so a caller can change the returned list
    ''' without affecting later reads; each property returns the same number of entries in both
    ''' versions, and only the values differ.
    ''' </summary>
    Public ReadOnly Property UmbralesRecon0 As List(Of Single)
        Get
            Dim _UmbralesRecon0 As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon0 = New List(Of Single)
                _UmbralesRecon0.Add(50)
                _UmbralesRecon0.Add(50)
                Return _UmbralesRecon0
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon0 = New List(Of Single)
                _UmbralesRecon0.Add(90)
                _UmbralesRecon0.Add(99)
                Return _UmbralesRecon0
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' A single entry: 50 for 8.x, 99 for 9.x.
    ''' </summary>
    Public ReadOnly Property UmbralesRecon1 As List(Of Single)
        Get
            Dim _UmbralesRecon1 As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon1 = New List(Of Single)
                _UmbralesRecon1.Add(50)
                Return _UmbralesRecon1
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon1 = New List(Of Single)
                _UmbralesRecon1.Add(99)
                Return _UmbralesRecon1
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Two entries of equal value in each version, 50 and 50 or 90 and 90.
    ''' </summary>
    Public ReadOnly Property UmbralesRecon2 As List(Of Single)
        Get
            Dim _UmbralesRecon As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(50)
                _UmbralesRecon.Add(50)
                Return _UmbralesRecon
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(90)
                _UmbralesRecon.Add(90)
                Return _UmbralesRecon
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same shape as the previous list, but with 99, 99 for 9.x instead of 90, 90.
    ''' </summary>
    Public ReadOnly Property UmbralesRecon3 As List(Of Single)
        Get
            Dim _UmbralesRecon As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(50)
                _UmbralesRecon.Add(50)
                Return _UmbralesRecon
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(99)
                _UmbralesRecon.Add(99)
                Return _UmbralesRecon
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    Public ReadOnly Property UmbralesRecon4 As List(Of Single)
        Get
            Dim _UmbralesRecon As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(50)
                Return _UmbralesRecon
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(99)
                Return _UmbralesRecon
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property

    ''' <summary>
    ''' The second entry is the lower one in both versions: 30 below 50 for 8.x, and 90 below 99 for
    ''' 9.x.
    ''' </summary>
    Public ReadOnly Property UmbralesRecon5 As List(Of Single)
        Get
            Dim _UmbralesRecon As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(50)
                _UmbralesRecon.Add(30)
                Return _UmbralesRecon
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(99)
                _UmbralesRecon.Add(90)
                Return _UmbralesRecon
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    
    ''' <summary>
    ''' The longest digit list, with four entries; for 9.x only the last entry drops to 90.
    ''' </summary>
    Public ReadOnly Property UmbralesRecon6 As List(Of Single)
        Get
            Dim _UmbralesRecon As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(50)
                _UmbralesRecon.Add(50)
                _UmbralesRecon.Add(50)
                _UmbralesRecon.Add(50)
                Return _UmbralesRecon
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(99)
                _UmbralesRecon.Add(99)
                _UmbralesRecon.Add(99)
                _UmbralesRecon.Add(90)
                Return _UmbralesRecon
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Three equal entries per version: 75 for 8.x and 99.5 for 9.x.
    ''' </summary>
    Public ReadOnly Property UmbralesRecon7 As List(Of Single)
        Get
            Dim _UmbralesRecon As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(75)
                _UmbralesRecon.Add(75)
                _UmbralesRecon.Add(75)
                Return _UmbralesRecon
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(99.5)
                _UmbralesRecon.Add(99.5)
                _UmbralesRecon.Add(99.5)
                Return _UmbralesRecon
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    Public ReadOnly Property UmbralesRecon8 As List(Of Single)
        Get
            Dim _UmbralesRecon As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(50)
                _UmbralesRecon.Add(50)
                Return _UmbralesRecon
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(99)
                _UmbralesRecon.Add(90)
                Return _UmbralesRecon
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' The second entry moves in opposite directions between versions: 10 for 8.x, below the first
    ''' entry, but 99.5 for 9.x, above the first.
    ''' </summary>
    Public ReadOnly Property UmbralesRecon9 As List(Of Single)
        Get
            Dim _UmbralesRecon As List(Of Single)
            If _eversion = GdViewerVersion.Ocho Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(50)
                _UmbralesRecon.Add(10)
                Return _UmbralesRecon
            ElseIf _eversion = GdViewerVersion.Nueve Then
                _UmbralesRecon = New List(Of Single)
                _UmbralesRecon.Add(99)
                _UmbralesRecon.Add(99.5)
                Return _UmbralesRecon
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' In these getters the property name, assigned inside Get, is the implicit return variable, so
    ''' these lines fill the list to be returned rather than calling the getter again.
    ''' </summary>
    Public ReadOnly Property UmbralesReconS1 As List(Of Single)
        Get
            If _eversion = GdViewerVersion.Ocho Then
                UmbralesReconS1 = New List(Of Single)
                UmbralesReconS1.Add(75)
                UmbralesReconS1.Add(75)
                Return UmbralesReconS1
            ElseIf _eversion = GdViewerVersion.Nueve Then
                UmbralesReconS1 = New List(Of Single)
                UmbralesReconS1.Add(99.8)
                UmbralesReconS1.Add(99.8)
                Return UmbralesReconS1
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' For 8.x the last two entries are 10, and for 9.x they are 75, while the first entry stays
    ''' near the top of each version's range.
    ''' </summary>
    Public ReadOnly Property UmbralesReconS2 As List(Of Single)
        Get
            If _eversion = GdViewerVersion.Ocho Then
                UmbralesReconS2 = New List(Of Single)
                UmbralesReconS2.Add(75)
                UmbralesReconS2.Add(10)
                UmbralesReconS2.Add(10)
                Return UmbralesReconS2
            ElseIf _eversion = GdViewerVersion.Nueve Then
                UmbralesReconS2 = New List(Of Single)
                UmbralesReconS2.Add(99.8)
                UmbralesReconS2.Add(75)
                UmbralesReconS2.Add(75)
                Return UmbralesReconS2
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Four equal entries for 9.x (90), while 8.x uses 10, 10, 15, 15, the lowest values in the
    ''' factory.
    ''' </summary>
    Public ReadOnly Property UmbralesReconS3 As List(Of Single)
        Get
            If _eversion = GdViewerVersion.Ocho Then
                UmbralesReconS3 = New List(Of Single)
                UmbralesReconS3.Add(10)
                UmbralesReconS3.Add(10)
                UmbralesReconS3.Add(15)
                UmbralesReconS3.Add(15)
                Return UmbralesReconS3
            ElseIf _eversion = GdViewerVersion.Nueve Then
                UmbralesReconS3 = New List(Of Single)
                UmbralesReconS3.Add(90)
                UmbralesReconS3.Add(90)
                UmbralesReconS3.Add(90)
                UmbralesReconS3.Add(90)
                Return UmbralesReconS3
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty list for both versions, so a loop over it checks nothing, and reading any
    ''' index throws ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property UmbralesReconS4 As List(Of Single)
        Get
            If _eversion = GdViewerVersion.Ocho Then
                UmbralesReconS4 = New List(Of Single)
                Return UmbralesReconS4
            ElseIf _eversion = GdViewerVersion.Nueve Then
                UmbralesReconS4 = New List(Of Single)
                Return UmbralesReconS4
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' The third entry is the low one in both versions: 15 for 8.x and 75 for 9.x.
    ''' </summary>
    Public ReadOnly Property UmbralesReconS5 As List(Of Single)
        Get
            If _eversion = GdViewerVersion.Ocho Then
                UmbralesReconS5 = New List(Of Single)
                UmbralesReconS5.Add(50)
                UmbralesReconS5.Add(50)
                UmbralesReconS5.Add(15)
                UmbralesReconS5.Add(50)
                Return UmbralesReconS5
            ElseIf _eversion = GdViewerVersion.Nueve Then
                UmbralesReconS5 = New List(Of Single)
                UmbralesReconS5.Add(99)
                UmbralesReconS5.Add(99)
                UmbralesReconS5.Add(75)
                UmbralesReconS5.Add(99)
                Return UmbralesReconS5
            Else
                Throw New Exception("Versión de GDPicture no establecida en la factoría de umbrales")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Reads and classifies the version at once, so _eversion is fixed for the life of the factory;
    ''' DelimitadorDeCaracteres passes its own GdPictureImaging here.
    ''' </summary>
    Public Sub New(GdPictureImaging As GdPicture9.GdPictureImaging)
        _version = GdPictureImaging.GetVersion
        DetectaVersion()
    End Sub
    ''' <summary>
    ''' Creates a GdPictureImaging only to read its version number.
    ''' </summary>
    Public Sub New()
        Me.New(New GdPicture9.GdPictureImaging)
    End Sub
    ''' <summary>
    ''' Se determina que versión de GdPicture está instalada en la Maquina
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DetectaVersion()
        ' Half-open ranges: 8.0 up to but not including 9 gives Ocho, and 9.0 up to but not
        ' including 10 gives Nueve; for example 9.5 gives Nueve, while 7.9 or 10.0 give
        ' No_Establecida.
        If (_version >= 8 And _version < 9) Then
            _eversion = GdViewerVersion.Ocho
        ElseIf (_version >= 9 And _version < 10) Then
            _eversion = GdViewerVersion.Nueve
        Else
            _eversion = GdViewerVersion.No_Establecida
        End If
    End Sub
End Class
