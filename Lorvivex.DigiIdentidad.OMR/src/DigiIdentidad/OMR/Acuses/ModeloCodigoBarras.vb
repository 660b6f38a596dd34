' Describes one barcode for the acuse reader: its saved settings are the accepted types, a
' location offset and whether it lies below the boxes, while the value, type, rectangle and
' confidence found at run time are kept out of XML. TipoDetectadoOK checks the detected type
' against the accepted list. The accepted list is written to and read from XML only through
' TiposEsperadosXml, so that a saved model replaces the constructor's defaults instead of adding
' to them.
Imports GdPicture9
Imports System.Drawing
Imports System.Xml.Serialization

Namespace DigiIdentidad.OMR.Acuses

    <Serializable()>
    Public Class ModeloCodigoBarras

        ''' <summary>
        ''' Accepted barcode types: the constructor fills the defaults, and reading from XML swaps
        ''' in a new list.
        ''' </summary>
        Private _TiposEsperados As New List(Of GdPicture9.Barcode1DReaderType)
        Private _Localizacion As New LocalizacionOffsetCasilla
        ''' <summary>
        ''' Starts as True and, unlike the run-time fields, is saved to XML.
        ''' </summary>
        Private _DebajoDeCasillas As Boolean = True

        ' Valores detectados en runtime 
        Private _Valor As String
        Private _TipoDetectado As Barcode1DReaderType
        ''' <summary>
        ''' Rectangle is a structure, so Nothing gives an empty rectangle with every field zero.
        ''' </summary>
        Private _RectanguloDetectado As Rectangle = Nothing
        Private _IndiceConfianza As Integer

        ''' <summary>
        ''' XmlSerializer also runs this constructor before it sets the saved properties, so the
        ''' defaults added here only last if TiposEsperadosXml is never set.
        ''' </summary>
        Public Sub New()

            _TiposEsperados.AddRange(New Barcode1DReaderType() {CType(1048576, Barcode1DReaderType),
                                                                CType(524288, Barcode1DReaderType),
                                                                CType(128, Barcode1DReaderType),
                                                                CType(4096, Barcode1DReaderType),
                                                                CType(32, Barcode1DReaderType),
                                                                CType(16384, Barcode1DReaderType),
                                                                CType(64, Barcode1DReaderType),
                                                                CType(256, Barcode1DReaderType),
                                                                CType(8192, Barcode1DReaderType),
                                                                CType(32768, Barcode1DReaderType),
                                                                CType(131072, Barcode1DReaderType),
                                                                CType(8, Barcode1DReaderType),
                                                                CType(1, Barcode1DReaderType),
                                                                CType(4, Barcode1DReaderType),
                                                                CType(2, Barcode1DReaderType),
                                                                CType(16, Barcode1DReaderType),
                                                                CType(65536, Barcode1DReaderType),
                                                                CType(262144, Barcode1DReaderType),
                                                                CType(262144, Barcode1DReaderType)})

        End Sub

        ''' <summary>
        ''' Kept out of XML so the list is not written twice. The setter keeps the caller's list
        ''' itself, so later changes to that list also show up here.
        ''' </summary>
        <XmlIgnore>
        Public Property TiposEsperados() As List(Of GdPicture9.Barcode1DReaderType)
            Get
                Return Me._TiposEsperados
            End Get
            Set(ByVal value As List(Of GdPicture9.Barcode1DReaderType))
                Me._TiposEsperados = value
            End Set
        End Property

        ''' <summary>
        ''' TiposEsperados as written to XML. XmlSerializer adds a list's items to the list the
        ''' constructor already filled, so reading a saved model kept every default type too; an
        ''' array is replaced instead.
        ''' </summary>
        <XmlArray("TiposEsperados")>
        Public Property TiposEsperadosXml() As GdPicture9.Barcode1DReaderType()
            Get
                ' ToArray returns a copy, so editing the returned array does not change the model.
                Return Me._TiposEsperados.ToArray()
            End Get
            Set(ByVal value As GdPicture9.Barcode1DReaderType())
                ' Builds a fresh list from the array, which drops the constructor's defaults
                ' completely.
                Me._TiposEsperados = New List(Of GdPicture9.Barcode1DReaderType)(value)
            End Set
        End Property

        Public Property Localizacion() As LocalizacionOffsetCasilla
            Get
                Return Me._Localizacion
            End Get
            Set(ByVal value As LocalizacionOffsetCasilla)
                Me._Localizacion = value
            End Set
        End Property

        Public Property DebajoDeCasillas() As Boolean
            Get
                Return Me._DebajoDeCasillas
            End Get
            Set(ByVal value As Boolean)
                Me._DebajoDeCasillas = value
            End Set
        End Property

        ''' <summary>
        ''' This property and the ones below it hold results from a single read and are not saved.
        ''' </summary>
        <XmlIgnore>
        Public Property Valor() As String
            Get
                Return Me._Valor
            End Get
            Set(ByVal value As String)
                Me._Valor = value
            End Set
        End Property

        <XmlIgnore>
        Public Property TipoDetectado() As Barcode1DReaderType
            Get
                Return Me._TipoDetectado
            End Get
            Set(ByVal value As Barcode1DReaderType)
                Me._TipoDetectado = value
            End Set
        End Property

        <XmlIgnore>
        Public ReadOnly Property TipoDetectadoOK() As Boolean
            Get
                ' A plain membership test on the enum value. For example, if TipoDetectado holds
                ' 128 and 128 is in the list, the result is True. If an empty array was loaded
                ' from XML, the result is always False.
                If _TiposEsperados.Contains(_TipoDetectado) Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        <XmlIgnore>
        Public Property RectanguloDetectado() As Rectangle
            Get
                Return Me._RectanguloDetectado
            End Get
            Set(ByVal value As Rectangle)
                Me._RectanguloDetectado = value
            End Set
        End Property

        <XmlIgnore>
        Public Property IndiceConfianza() As Integer
            Get
                Return Me._IndiceConfianza
            End Get
            Set(ByVal value As Integer)
                Me._IndiceConfianza = value
            End Set
        End Property
    End Class


End Namespace
